' Holds module-wide Solid Edge state and detects which Solid Edge release is installed. The shared
' fields keep an application reference, the reference plane names for assemblies and parts, a save
' state and a sketch-mode flag. GetSEversion checks the local machine registry one release key at
' a time, newest first, and returns the label of the first key that opens, or an empty string when
' none does. An exception from one check is swallowed, so the search moves on to the next older
' release.
Imports SolidEdgeAssembly.ConstraintTypeConstants
Imports Microsoft.Win32
<Serializable>
Partial Module CadRoutines

    ''' <summary>
    ''' The Solid Edge application object is held at module level, so every routine in the module
    ''' shares one reference.
    ''' </summary>
    Private objCAD As SolidEdgeFramework.Application

    ''' <summary>
    ''' The assembly and part plane names hold the same text but are separate fields, so either set
    ''' can change without the other. Only the right-plane assembly name is Public.
    ''' </summary>
    Dim strFrontPlaneAssy As String = "Front Plane"
    Dim strTopPlaneAssy As String = "Top Plane"
    Public strRightPlaneAssy As String = "Right Plane"

    Dim strFrontPlanePart As String = "Front Plane"
    Dim strTopPlanePart As String = "Top Plane"
    Dim strRightPlanePart As String = "Right Plane"

    Dim OriginArray() As Object

    Private m_SaveState As Integer
    Private m_blnFullyConstrainedSketchMode As Boolean

    Public Function GetSEversion() As String
        ' Each check has its own Try, so an exception while opening one key, such as denied
        ' access, skips to the next older release instead of ending the search.
        Try
            ' A new release needs its own block above this one so that the newest-first order is
            ' kept. The label is ST followed by the key number less 100, so "Version 114" becomes
            ' "ST14" and "Version 109" "ST9".
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Unigraphics Solutions\Solid Edge\Version 114", RegistryKeyPermissionCheck.Default, System.Security.AccessControl.RegistryRights.ExecuteKey)
            ' OpenSubKey returns Nothing when the key is absent, which is the usual result for a
            ' release that is not installed.
            If Not regKey Is Nothing Then
                Return "ST14"
            End If
        Catch
        End Try
        Try
            ' If both 114 and 113 exist, the function has already returned "ST14", so the newest
            ' installed release wins.
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Unigraphics Solutions\Solid Edge\Version 113", RegistryKeyPermissionCheck.Default, System.Security.AccessControl.RegistryRights.ExecuteKey)
            If Not regKey Is Nothing Then
                Return "ST13"
            End If
        Catch
        End Try
        Try
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Unigraphics Solutions\Solid Edge\Version 112", RegistryKeyPermissionCheck.Default, System.Security.AccessControl.RegistryRights.ExecuteKey)
            If Not regKey Is Nothing Then
                Return "ST12"
            End If
        Catch
        End Try
        Try
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Unigraphics Solutions\Solid Edge\Version 111", RegistryKeyPermissionCheck.Default, System.Security.AccessControl.RegistryRights.ExecuteKey)
            If Not regKey Is Nothing Then
                Return "ST11"
            End If
        Catch
        End Try
        Try
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Unigraphics Solutions\Solid Edge\Version 110", RegistryKeyPermissionCheck.Default, System.Security.AccessControl.RegistryRights.ExecuteKey)
            If Not regKey Is Nothing Then
                Return "ST10"
            End If
        Catch
        End Try
        Try
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Unigraphics Solutions\Solid Edge\Version 109", RegistryKeyPermissionCheck.Default, System.Security.AccessControl.RegistryRights.ExecuteKey)
            If Not regKey Is Nothing Then
                Return "ST9"
            End If
        Catch
        End Try
        Try
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Unigraphics Solutions\Solid Edge\Version 108", RegistryKeyPermissionCheck.Default, System.Security.AccessControl.RegistryRights.ExecuteKey)
            If Not regKey Is Nothing Then
                Return "ST8"
            End If
        Catch
        End Try
        Try
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Unigraphics Solutions\Solid Edge\Version 107", RegistryKeyPermissionCheck.Default, System.Security.AccessControl.RegistryRights.ExecuteKey)
            If Not regKey Is Nothing Then
                Return "ST7"
            End If
        Catch
        End Try
        Try
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Unigraphics Solutions\Solid Edge\Version 106", RegistryKeyPermissionCheck.Default, System.Security.AccessControl.RegistryRights.ExecuteKey)
            If Not regKey Is Nothing Then
                Return "ST6"
            End If
        Catch
        End Try
        ' Version 105 is the oldest key checked. "ST5" comes back only when none of the keys for
        ' 106 through 114 was found.
        Try
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Unigraphics Solutions\Solid Edge\Version 105", RegistryKeyPermissionCheck.Default, System.Security.AccessControl.RegistryRights.ExecuteKey)
            If Not regKey Is Nothing Then
                Return "ST5"
            End If
        Catch
        End Try

        ' An empty string means either that no checked key exists or that every check threw, and a
        ' caller cannot tell these two cases apart.
        Return ""
    End Function
End Module
