''' <summary>
''' About dialog: on load it shows the application's version, its link label opens a web page, and
''' its button launches the Windows System Information tool from a fixed path, showing an error box
''' if that fails.
''' </summary>
Public Class frmAbout

#Region "Main Form Code"

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Get version.
        Dim CurVersion As Version = My.Application.Info.Version
        ' Format into string.
        TextVersion.Text = "Version " & CurVersion.Major & "." & CurVersion.Minor & " Revision " & CurVersion.Revision
        ' Destroy version object.
        CurVersion = Nothing
    End Sub

    Private Sub TextWebVisit_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles TextWebVisit.LinkClicked
        Process.Start("http://www.welvitec.example/")
    End Sub

    Private Sub SIButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SIButton.Click
    
        ' Declare local variables
        Dim cmd As String = "C:\Program Files\Common Files\Microsoft" & Space(1) & "Shared\MSInfo\msinfo32.exe"

        ' Start the System Information program.
        Try
            Shell(cmd, AppWinStyle.NormalFocus)
        Catch
            ' The bare Catch shows this message for any exception Shell raises.
            MsgBox("Cannot start the System Information program." & Space(2) & "The program file was not found.", MsgBoxStyle.Critical, Me.Text & " - System Information")
        End Try

    End Sub

#End Region

End Class
