' A page that is not part of this code: a plain form, so that Previous and Next can open it.
Public Class frmLearnerInfo5
    Inherits System.Windows.Forms.Form
End Class
