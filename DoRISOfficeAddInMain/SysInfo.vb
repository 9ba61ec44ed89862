''' <summary>
''' Maps Environment.OSVersion's platform and major and minor version numbers to a readable Windows
''' name. Any combination not listed, such as major version 10, falls through every Select and
''' returns the initial value.
''' </summary>
Friend Class SysInfo
    Friend Function getOS() As String
        Dim strReturn As String
        Dim osInfo As OperatingSystem = Environment.OSVersion
        strReturn = ""
        Select Case osInfo.Platform
            Case PlatformID.Win32Windows
                strReturn = "Windows 9x"
            Case PlatformID.Win32NT
                Select Case osInfo.Version.Major
                    Case 4
                        strReturn = "Windows NT 4.0"
                    Case 5
                        Select Case osInfo.Version.Minor
                            Case 0
                                strReturn = "Windows 2000"
                            Case 1
                                ' XP Home and Professional share version 5.1, so the edition is
                                ' told apart by the text of the full OS name.
                                If My.Computer.Info.OSFullName.Contains("Home") Then
                                    strReturn = "Windows XP Home"
                                Else
                                    strReturn = "Windows XP Professional"
                                End If

                            Case 2
                                strReturn = "Windows Server 2003"
                        End Select
                    Case 6
                        ' Reads Environment.OSVersion again rather than osInfo, which comes from
                        ' the same property.
                        Select Case Environment.OSVersion.Version.Minor
                            Case 0
                                strReturn = "Windows Vista"
                            Case 1
                                ' Example: version 6.1 reaches here through Win32NT, major 6 and
                                ' minor 1, and yields "Windows 7".
                                strReturn = "Windows 7"
                            Case 2
                                strReturn = "Windows 8"
                        End Select
                End Select
            ' Win CE is matched by platform alone, without checking the version.
            Case PlatformID.WinCE
                strReturn = "Win CE"
        End Select
        Return strReturn
    End Function
End Class
