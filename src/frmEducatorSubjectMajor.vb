' A page that is not part of this code: a plain form, so that frmEducatorData's Next can open it.
Public Class frmEducatorSubjectMajor
    Inherits System.Windows.Forms.Form
    Dim Vedid As String

    Public WriteOnly Property EducatorId() As String
        Set(ByVal value As String)
            Vedid = value
        End Set
    End Property
End Class
