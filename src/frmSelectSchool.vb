Option Strict Off
Option Explicit On
Public Class frmSelectSchool
    ''' <summary>
    ''' Every page button: the EMIS number typed chooses the centre, its name and province are read
    ''' when it has general information, and the page opens. The menu stays open behind it.
    ''' </summary>
    Private Sub cmdPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLearnerInfo2.Click, cmdLearnerInfo2_1.Click, cmdLearnerInfo3.Click, cmdLearnerInfo4.Click, cmdLearnerInfo6.Click, cmdLearnerInfo7.Click, cmdAnnexure4.Click, cmdEducators.Click
        ' Empty or non-numeric text stops here, and the globals keep the previous centre's values.
        If Not IsNumeric(txtEmisNumber.Text) Then
            UserMessage("Please enter the EMIS number of the centre.")
            Exit Sub
        End If
        gEmisnumber = CDbl(txtEmisNumber.Text)
        ' These are reset before the lookup so that a centre with no general-information row gets
        ' an empty name and province 0, not the previous centre's values.
        g_CentreName = ""
        gProvCD = 0

        OpenCon()
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = cn
        cmd.CommandText = "SELECT Centres_name, ProvinceCD FROM tbl_general_Information WHERE NatEmis = ?"
        Dim rs As ADODB.Recordset = cmd.Execute(Nothing, New Object() {gEmisnumber})
        If Not rs.EOF Then
            g_CentreName = rs.Fields("Centres_name").Value.ToString
            ' Val gives 0 when ProvinceCD is null or not numeric.
            gProvCD = Val(rs.Fields("ProvinceCD").Value.ToString)
        End If
        rs.Close()

        ' Select Case True takes the first Case whose condition holds, which is the button that
        ' raised the event. Each page is the form's default instance, so a second click shows the
        ' same form again. cmdLearnerInfo7 opens frmLearnerInfo7_new_b4.
        Select Case True
            Case sender Is cmdLearnerInfo2 : frmLearnerInfo2.Show()
            Case sender Is cmdLearnerInfo2_1 : frmLearnerInfo2_1.Show()
            Case sender Is cmdLearnerInfo3 : frmLearnerInfo3.Show()
            Case sender Is cmdLearnerInfo4 : frmLearnerInfo4.Show()
            Case sender Is cmdLearnerInfo6 : frmLearnerInfo6.Show()
            Case sender Is cmdLearnerInfo7 : frmLearnerInfo7_new_b4.Show()
            Case sender Is cmdAnnexure4 : frmAnnexure4.Show()
            Case sender Is cmdEducators : frmSelectEducator.Show()
        End Select
    End Sub
End Class
