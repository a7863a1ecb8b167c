''' <summary>
''' The main window starts with its property grid, and its title names the Solid Edge
''' release found among the installed ones.
''' </summary>
Public Class StartTests

    <Fact> Public Sub TitleNamesTheNewestInstalledRelease()
        Dim strKey As String = "SOFTWARE\Unigraphics Solutions\Solid Edge\Version 112"
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(strKey).Close()
        Try
            Dim frmMain As New frmGearTeq
            Assert.Equal("GearTeqSE ST12", frmMain.Text)
            Assert.Equal(DockStyle.Fill, frmMain.grdData.Dock)
        Finally
            Microsoft.Win32.Registry.LocalMachine.DeleteSubKey(strKey)
        End Try
        Assert.Equal("GearTeqSE", New frmGearTeq().Text)
    End Sub

End Class
