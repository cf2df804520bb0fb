' Defines a pricing rule that owns three detail lists (requirements, actions and checks) linked by
' ruleno. Init and New create them, AfterLoad and AfterSave load and save them with the rule, and
' validation walks requirements, then actions.
Namespace Invoice

Public Class Inv_Rule
    Inherits DD.Invoice.Inv_Rule


    Public Property Requirements As propInv_Rule_Req
    Public Property Actions As propInv_Rule_Action
    Public Property Checks As propInv_Rule_Check


    ''' <summary>
    ''' The detail lists exist from construction, so later Load, Save or enumeration never meets an
    ''' unset list.
    ''' </summary>
    Public Sub New()
        ' Master-Detail Properties
        Requirements = New propInv_Rule_Req(Me)
        Actions = New propInv_Rule_Action(Me)
        Checks = New propInv_Rule_Check(Me)
    End Sub

    Public Sub Init(ddx As MelreDorContext)

        ' End users allowed to add records...

        _ddx = ddx

        'Add Initialisation like table defaults here:
        Requirements.NewMaster()
        Actions.NewMaster()
        Checks.NewMaster()

        ' New rules default to requiring all requirements (AND) and to matching more than once.
        requirement_operator = RequirementOperators.OP_AND
        match_only_once = False

    End Sub

    Private Sub Inv_Rule_AfterLoad() Handles Me.AfterLoad
        ' Load the Requirements - Fill in the extra Req Detail fields
        Requirements.Load(_ddx)
        Actions.Load(_ddx)
        Checks.Load(_ddx)

        ' Rows stored with an empty operator are treated as AND.
        If String.IsNullOrEmpty(requirement_operator) Then requirement_operator = RequirementOperators.OP_AND

    End Sub

    Private Sub Inv_Rule_AfterSave() Handles Me.AfterSave
        Requirements.Save(_ddx)
        Actions.Save(_ddx)
        Checks.Save(_ddx)
    End Sub

    Public Function isValid() As Boolean
        ClearErrors()

        ' Check Requirements
        For Each Req In Requirements

            If Req.isValid() = False Then

                SetColumnError("name", $"Requirement: {Req.Error}")
                PropertyHasChanged("name")
                Return False

            End If

        Next

        ' Check Actions

        For Each Act In Actions

            If Act.isValid() = False Then

                SetColumnError("name", $"Action: {Act.Error}")
                PropertyHasChanged("name")
                Return False

            End If

        Next

        ' Raising a change on name in both outcomes lets bound views refresh the shown error or
        ' clear it.
        PropertyHasChanged("name")
        Return True


    End Function

    Class WebOrderRestrictions
        Public Shared Include As String = Nothing
        Public Shared Exclude As String = "E"
    End Class

    Class RequirementOperators
        Public Shared OP_AND As String = "AND"
        Public Shared OP_OR As String = "OR"

    End Class


End Class
End Namespace
