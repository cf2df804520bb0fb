' Subclasses of the generated data classes for the pending-summary and till tables. The till
' employee and machine classes attach to their Inv_Tillno parent through IDetailObject and expose
' a Display text that loads the related record on demand.
Namespace Invoice

    Public Class Inv_Summary_Pending
        Inherits melredor.DD.Invoice.Inv_Summary_Pending


    End Class
End Namespace
Namespace Invoice

    Public Class Inv_Till_Employee
        Inherits melredor.DD.Invoice.Inv_Till_Employee
        Implements IDetailObject(Of Inv_Tillno)
        ''' <summary>
        ''' Attaching to a till is delegated to setTill.
        ''' </summary>
        Public Sub setParent(ob As Inv_Tillno) Implements IDetailObject(Of Inv_Tillno).setParent
            setTill(ob)
        End Sub

        Public ReadOnly Property Display As String
            Get
                ' Shows empcode and display name after loading the employee record; a missing
                ' employee number or any exception while loading gives an empty string.
                Try
                    If employeeno.HasValue Then
                        loadEmployee(False, False)
                        Return String.Format("{0} - {1}", Me.Employee.empcode, Me.Employee.DisplayName)
                    Else
                        Return String.Empty
                    End If
                Catch ex As Exception
                    Return String.Empty
                End Try
            End Get
        End Property
    End Class
End Namespace


Namespace Invoice

    Public Class Inv_Till_Machine
        Inherits melredor.DD.Invoice.Inv_Till_Machine
        Implements IDetailObject(Of Inv_Tillno)
        Public Sub setParent(ob As Inv_Tillno) Implements IDetailObject(Of Inv_Tillno).setParent
            setTill(ob)
        End Sub

        Public ReadOnly Property Display As String
            Get
                ' Works the same way for the machine, showing its machineno_NiceID and
                ' computername.
                Try
                    If machineno.HasValue Then
                        loadMachine(False, False)
                        Return String.Format("{0} - {1}", Me.Machine.machineno_NiceID, Me.Machine.computername)
                    Else
                        Return String.Empty
                    End If
                Catch ex As Exception
                    Return String.Empty
                End Try
            End Get
        End Property
    End Class
End Namespace
