' Matches bank transactions against stored rules and turns the best rule into a prefilled bank
' detail line. Matches loads every rule and keeps those whose DoesMatch accepts the transaction.
' It scores each kept rule with MatchPercentage, parks the score in _tmpMatchPerc and sorts on it.
' The top rule's GetTemplate output becomes the single detail of a new transaction. Init seeds
' branch and VAT defaults, and setting glaccountno later replaces the VAT type with that account's
' default.
Imports FuzzyStrings

Namespace GL
    Public Class Gl_Bank_Matchrule
        Inherits melredor.DD.GL.Gl_Bank_Matchrule


        Public Sub Init(ByVal ddx As MelreDorContext)
            _ddx = ddx
            branchno = ddx.DefaultBranchNo
            vattypeno = ddx.DefaultTaxSystem.NotApplicable.vatno
        End Sub

        Public Function DoesMatch(t As Gl_Bank_Transaction) As Boolean
            Dim _desc As String = t.description
            If String.IsNullOrWhiteSpace(_desc) Then Return False
            If String.IsNullOrWhiteSpace(match_description) Then Return False

            'split words
            Dim mdarr() As String = match_description.ToLowerInvariant.Split(" ".ToCharArray)
            _desc = _desc.ToLowerInvariant()
            ' Every space-separated word of match_description must appear somewhere in the
            ' lowercased description, in any order and even inside longer words; e.g. "abc shop"
            ' accepts "ABC Shop Lane 4". Doubled spaces yield empty words, which String.Contains
            ' always accepts, so they never reject.
            For Each word As String In mdarr
                If Not _desc.Contains(word) Then Return False
            Next

            ' & match_bankno = banktrans bankno OR matchbankno = NULL -- ie no preference
            If match_bankno.HasValue AndAlso (match_bankno = t.bankno) = False Then
                ' Reached only when the rule names a bank and it differs from the transaction's
                ' bank; a rule with no bank accepts any bank.
                Return False
            End If
            Return True
        End Function

        Public Function MatchPercentage(t As Gl_Bank_Transaction) As Double
            Dim _desc As String = t.description
            If String.IsNullOrWhiteSpace(_desc) Then Return 0D
            If String.IsNullOrWhiteSpace(match_description) Then Return 0D

            _desc = _desc.ToLowerInvariant()
            ' Both sides are lowercased so case never affects the FuzzyStrings score; a blank
            ' description on either side scores 0.
            Return match_description.ToLowerInvariant.MatchPercentage(_desc)
        End Function

        Public Function GetTemplate() As Gl_Bank_Detail
            Dim rs As New Gl_Bank_Detail
            ' Flags the detail as built from a rule rather than typed in.
            rs.__FromRuleMatch = True
            rs._ddx = _ddx
            rs.description = description
            rs.glaccountno = Me.glaccountno
            rs.customerno = Me.customerno
            rs.supplierno = Me.supplierno
            rs.vattypeno = Me.vattypeno
            rs.reference = Me.reference
            ' Branch and VAT type hold Init's defaults unless changed on the rule.
            rs.branchno = Me.branchno
            rs.projectno = Me.projectno
            Return rs
        End Function

        Private Sub Gl_Bank_Matchrule_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
            If e.PropertyName = "glaccountno" Then
                If glaccountno.HasValue Then
                    loadGlaccount()
                    ' Runs on every new account value and overrides any VAT type chosen before;
                    ' clearing the account leaves the VAT type as it was.
                    vattypeno = Glaccount.vatdefaultno
                End If
            End If
        End Sub

        ''' <summary>
        ''' Scratch score written by Matches on the rule objects from ddx.All, so it keeps the last
        ''' scored transaction's value.
        ''' </summary>
        Public Property _tmpMatchPerc As Double

        Public Shared Function Matches(ddx As MelreDorContext, target As Gl_Bank_Transaction) As Gl_Bank_Transaction

            Dim rulelist As MelreDorBindingList(Of Gl_Bank_Matchrule) = ddx.All(Of Gl_Bank_Matchrule)()
            Dim matchresult As New List(Of Gl_Bank_Matchrule)

            For Each rule As Gl_Bank_Matchrule In rulelist
                If rule.DoesMatch(target) Then
                    rule._tmpMatchPerc = rule.MatchPercentage(target)
                    matchresult.Add(rule)
                End If
            Next
            ' OrderByDescending is stable, so rules with equal scores keep their order from
            ' rulelist and the earliest of them wins.
            Dim fmlist As List(Of Gl_Bank_Matchrule) = matchresult.OrderByDescending(Function(r) r._tmpMatchPerc).ToList

            If fmlist.Count = 0 Then
                Return Nothing
            End If

            Dim mfirsrecord As Gl_Bank_Matchrule = fmlist(0)

            Dim btrans As New Gl_Bank_Transaction
            btrans.Details.NewMaster()
            btrans.Details.Add(mfirsrecord.GetTemplate)

            ' The target itself is not modified; callers get a fresh transaction carrying only the
            ' top rule's template, or Nothing when no rule matched.
            Return btrans
        End Function

    End Class
End Namespace
