' Holds module-wide state for driving Solid Edge through its COM framework, such as application
' references and reference plane names, and detects which Solid Edge release is installed.
' GetSEversion probes the local machine registry for version keys from newest to oldest and
' returns a short release label for the first one it finds. It needs no prior setup and reads or
' writes none of the module's fields.
#Region "Imports"

Imports System.Runtime.InteropServices.Marshal
Imports SolidEdgeFramework

#End Region

<Serializable()> Partial Module CadRoutines

    Private m_SaveState As Integer
    Private m_blnFullyConstrainedSketchMode As Boolean
    Private objCAD As SolidEdgeFramework.Application
    Private OriginArray() As Object
    ''' <summary>
    ''' WithEvents lets methods of this module handle events raised by the Solid Edge application
    ''' object through Handles clauses.
    ''' </summary>
    Private WithEvents objApplication As SolidEdgeFramework.Application


    ''' <summary>
    ''' Default reference plane names, kept separately for assembly and part documents. The assembly
    ''' right plane name is public, so code outside this module can read or change it.
    ''' </summary>
    Private strFrontPlaneAssy As String = "Front Plane"
    Private strTopPlaneAssy As String = "Top Plane"
    Public strRightPlaneAssy As String = "Right Plane"
    Private strFrontPlanePart As String = "Front Plane"
    Private strTopPlanePart As String = "Top Plane"
    Private strRightPlanePart As String = "Right Plane"

    ''' <summary>
    ''' Keys are checked newest first, so when several releases are installed the highest one wins;
    ''' with Version 112 and Version 110 both present, the result is "ST12".
    ''' </summary>
    Function GetSEversion() As String
        Dim regVers As Microsoft.Win32.RegistryKey
        Try
            ' Asking only for ExecuteKey rights opens the key for reading. OpenSubKey returns
            ' Nothing when the key is absent, and the code then moves on to the next probe.
            regVers = Microsoft.Win32.Registry.LocalMachine.OpenSubKey _
            (name:="SOFTWARE\Unigraphics Solutions\Solid Edge\Version 114",
             permissionCheck:=Microsoft.Win32.RegistryKeyPermissionCheck.Default,
             rights:=System.Security.AccessControl.RegistryRights.ExecuteKey)
            ' Each label is ST followed by the key's last two digits without a leading zero, so
            ' Version 114 gives "ST14" and Version 105 gives "ST5".
            If Not regVers Is Nothing Then Return "ST14"
        Catch
        End Try
        ' Each probe has its own empty Catch, so a security or access failure on one key is
        ' treated like a missing key and the search goes on to the next older release.
        Try
            regVers = Microsoft.Win32.Registry.LocalMachine.OpenSubKey _
            (name:="SOFTWARE\Unigraphics Solutions\Solid Edge\Version 113",
             permissionCheck:=Microsoft.Win32.RegistryKeyPermissionCheck.Default,
             rights:=System.Security.AccessControl.RegistryRights.ExecuteKey)
            If Not regVers Is Nothing Then Return "ST13"
        Catch
        End Try
        Try
            regVers = Microsoft.Win32.Registry.LocalMachine.OpenSubKey _
            (name:="SOFTWARE\Unigraphics Solutions\Solid Edge\Version 112",
             permissionCheck:=Microsoft.Win32.RegistryKeyPermissionCheck.Default,
             rights:=System.Security.AccessControl.RegistryRights.ExecuteKey)
            If Not regVers Is Nothing Then Return "ST12"
        Catch
        End Try
        Try
            regVers = Microsoft.Win32.Registry.LocalMachine.OpenSubKey _
            (name:="SOFTWARE\Unigraphics Solutions\Solid Edge\Version 111",
             permissionCheck:=Microsoft.Win32.RegistryKeyPermissionCheck.Default,
             rights:=System.Security.AccessControl.RegistryRights.ExecuteKey)
            If Not regVers Is Nothing Then Return "ST11"
        Catch
        End Try
        Try
            regVers = Microsoft.Win32.Registry.LocalMachine.OpenSubKey _
            (name:="SOFTWARE\Unigraphics Solutions\Solid Edge\Version 110",
             permissionCheck:=Microsoft.Win32.RegistryKeyPermissionCheck.Default,
             rights:=System.Security.AccessControl.RegistryRights.ExecuteKey)
            If Not regVers Is Nothing Then Return "ST10"
        Catch
        End Try
        Try
            regVers = Microsoft.Win32.Registry.LocalMachine.OpenSubKey _
            (name:="SOFTWARE\Unigraphics Solutions\Solid Edge\Version 109",
             permissionCheck:=Microsoft.Win32.RegistryKeyPermissionCheck.Default,
             rights:=System.Security.AccessControl.RegistryRights.ExecuteKey)
            If Not regVers Is Nothing Then Return "ST9"
        Catch
        End Try
        Try
            regVers = Microsoft.Win32.Registry.LocalMachine.OpenSubKey _
            (name:="SOFTWARE\Unigraphics Solutions\Solid Edge\Version 108",
             permissionCheck:=Microsoft.Win32.RegistryKeyPermissionCheck.Default,
             rights:=System.Security.AccessControl.RegistryRights.ExecuteKey)
            If Not regVers Is Nothing Then Return "ST8"
        Catch
        End Try
        Try
            regVers = Microsoft.Win32.Registry.LocalMachine.OpenSubKey _
            (name:="SOFTWARE\Unigraphics Solutions\Solid Edge\Version 107",
             permissionCheck:=Microsoft.Win32.RegistryKeyPermissionCheck.Default,
             rights:=System.Security.AccessControl.RegistryRights.ExecuteKey)
            If Not regVers Is Nothing Then Return "ST7"
        Catch
        End Try
        Try
            regVers = Microsoft.Win32.Registry.LocalMachine.OpenSubKey _
            (name:="SOFTWARE\Unigraphics Solutions\Solid Edge\Version 106",
             permissionCheck:=Microsoft.Win32.RegistryKeyPermissionCheck.Default,
             rights:=System.Security.AccessControl.RegistryRights.ExecuteKey)
            If Not regVers Is Nothing Then Return "ST6"
        Catch
        End Try
        Try
            regVers = Microsoft.Win32.Registry.LocalMachine.OpenSubKey _
            (name:="SOFTWARE\Unigraphics Solutions\Solid Edge\Version 105",
             permissionCheck:=Microsoft.Win32.RegistryKeyPermissionCheck.Default,
             rights:=System.Security.AccessControl.RegistryRights.ExecuteKey)
            If Not regVers Is Nothing Then Return "ST5"
        Catch
        End Try
        ' An empty string means no key from Version 114 down to Version 105 was found or could be
        ' opened, so callers must treat "" as an unknown release.
        Return ""
    End Function

End Module
