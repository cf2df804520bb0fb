' Defines a document-image record that can belong to any of four parents: an adjustment journal, a
' GL detail line, a bank detail or a bank transaction. It implements IDetailObject once for each
' of them. Each parent-specific setParent method hands the parent to the matching base setter. The
' Docimg getter loads the linked image before returning it. Two shared helpers restamp the audit
' number on every image row linked to a given bank detail or bank transaction with one SQL update.
Imports melredor.Common

Namespace GL
Public Class Gl_Image
    Inherits DD.GL.Gl_Image
    Implements IDocImageImpl, IDetailObject(Of Gl_Adjustmentjournal), IDetailObject(Of Gldetail), IDetailObject(Of Gl_Bank_Detail),
        IDetailObject(Of Gl_Bank_Transaction)


    ''' <summary>
    ''' Shadows the base property so it can implement IDocImageImpl. Reads go through loadDocimg
    ''' first, so callers get a loaded image rather than an unfilled reference.
    ''' </summary>
    Public Shadows Property Docimg As C_Document_Image Implements IDocImageImpl.Docimg
        Get
            loadDocimg(False, False)
            Return MyBase.Docimg
        End Get
        Set(value As C_Document_Image)
            setDocimg(value)
        End Set
    End Property

    ''' <summary>
    ''' Passes straight through to the base value and exists only to satisfy IDocImageImpl.
    ''' </summary>
    Public Shadows Property docimgno As Integer? Implements IDocImageImpl.docimgno
        Get
            Return MyBase.docimgno
        End Get
        Set(value As Integer?)
            MyBase.docimgno = value
        End Set
    End Property


    Public Sub setParent(ob As Gl_Adjustmentjournal) Implements IDetailObject(Of Gl_Adjustmentjournal).setParent
        setAj(ob)
    End Sub

    Public Sub setParentGLdetail(ob As Gldetail) Implements IDetailObject(Of Gldetail).setParent
        setGldetail(ob)
    End Sub

    Public Sub setParentBankDetail(ob As Gl_Bank_Detail) Implements IDetailObject(Of Gl_Bank_Detail).setParent
        setBankdetail(ob)
    End Sub

    ''' <summary>
    ''' Updates every Gl_Image row whose bankdetailno matches, not just this instance. A null
    ''' auditno writes null.
    ''' </summary>
    Public Shared Sub UpdateAuditno(ddx As MelreDorContext, ob As Gl_Bank_Detail, auditno As Integer?)
        ddx.runSQL("UPDATE Gl_Image SET auditno=@auditno WHERE bankdetailno = @bankdetailno", New With {.bankdetailno = ob.bankdetailno, .auditno = auditno})
    End Sub

    ''' <summary>
    ''' Same bulk update as above, but it matches rows on banktransno.
    ''' </summary>
    Public Shared Sub UpdateAuditno(ddx As MelreDorContext, ob As Gl_Bank_Transaction, auditno As Integer?)
        ddx.runSQL("UPDATE Gl_Image SET auditno=@auditno WHERE banktransno = @banktransno", New With {.banktransno = ob.banktransno, .auditno = auditno})
    End Sub


    Public Sub setParentBankTrans(ob As Gl_Bank_Transaction) Implements IDetailObject(Of Gl_Bank_Transaction).setParent
        setBanktrans(ob)
    End Sub

End Class
End Namespace
