' Stand-in for Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printer (PowerPacks, not to be had here).
' The print handlers of frmLearnerInfo3 and frmLearnerInfo4 only construct it; a class with a constructor is all.
Namespace Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
    Public Class Printer
    End Class
End Namespace
