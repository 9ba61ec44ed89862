''' <summary>
''' The settings every job reads, from the store the settings forms write to. Flags hold "True"
''' or "False".
''' </summary>
Public Module DoRISSettings
    Private Const appName As String = "MIRES Outlook AddIn"
    Private Const section As String = "Application"

    Public UserName As String = ""
    ''' <summary>The password in clear; the store keeps it coded by crypt.RndCrypt.</summary>
    Public DecPwd As String = ""
    Public Url As String = ""
    Public UserLongName As String = ""
    Public DocumentTypeDD As String = ""
    Public DocumentTypeDV As String = ""
    Public Licence As String = ""
    Public showLoginScreen As String = ""
    Public showSettingsButton As String = ""
    Public wfRow As String = ""
    Public wfSize As String = ""
    Public wfCaption As String = ""
    Public userRefId As String = ""
    Public proxyAvailable As String = ""
    Public proxyAdress As String = ""
    Public proxyPort As String = ""
    Public proxyUsername As String = ""
    Public proxyPasswordCod As String = ""
    Public proxyWinAuth As String = ""
    Public proxyNetAuth As String = ""
    Public proxyDomain As String = ""
    Public proxyURI As String = ""
    Public hasDoc As Boolean = True
    Public hasWF As Boolean = False

    ''' <summary>
    ''' Reads every setting. checkSettings: an empty user name or URL shows the missing-information
    ''' message and gives False. fetchUserData: the user data not yet fetched from the server is
    ''' fetched now; False when that fails.
    ''' </summary>
    Public Function loadSettings(ByVal fetchUserData As Boolean, ByVal checkSettings As Boolean) As Boolean
        UserName = GetSetting(appName, section, "UserName", "")
        DecPwd = crypt.RndCrypt(GetSetting(appName, section, "Password", ""), "DoRIS/MIRES")
        Url = GetSetting(appName, section, "URL", "")
        DocumentTypeDD = GetSetting(appName, section, "DocumentType", "DD")
        DocumentTypeDV = GetSetting(appName, section, "DocumentTypeDV", "")
        Licence = GetSetting(appName, section, "Licence", "")
        showLoginScreen = GetSetting(appName, section, "ShowLoginScreen", "False")
        showSettingsButton = GetSetting(appName, section, "ShowSettingsButton", "True")
        UserLongName = GetSetting(appName, section, "UserLongName", "")
        userRefId = GetSetting(appName, section, "userRefId", "")
        wfRow = GetSetting(appName, section, "wfRow", "")
        wfSize = GetSetting(appName, section, "wfSize", "")
        wfCaption = GetSetting(appName, section, "wfCaption", "")
        proxyAvailable = GetSetting(appName, section, "ProxyAvailable", "False")
        proxyAdress = GetSetting(appName, section, "ProxyAdress", "")
        proxyPort = GetSetting(appName, section, "ProxyPort", "")
        proxyUsername = GetSetting(appName, section, "ProxyUserName", "")
        proxyPasswordCod = GetSetting(appName, section, "ProxyPassword", "")
        proxyWinAuth = GetSetting(appName, section, "ProxyWinAuth", "False")
        proxyNetAuth = GetSetting(appName, section, "ProxyNetAuth", "False")
        proxyDomain = GetSetting(appName, section, "ProxyDomain", "")
        proxyURI = GetSetting(appName, section, "ProxyURI", "")

        If checkSettings And (UserName = "" Or Url = "") Then
            MsgBox(My.Resources.Resource1.msgplausimissinginformation, MsgBoxStyle.Information, header)
            Return False
        End If
        If fetchUserData AndAlso GetSetting(appName, section, "fetchMyUserData", "") <> "ok" Then
            Return loadUserSettingsFromDoRIS(UserName, DecPwd, Url)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Fetches the user's long name, ref id, process document type and process list layout from
    ''' the server and stores them. A failure shows the connection message and gives False.
    ''' </summary>
    Public Function loadUserSettingsFromDoRIS(ByVal user As String, ByVal pwd As String, ByVal url As String) As Boolean
        Dim ws As New WebService
        Dim fields() As String = {"UserLongName", "userRefId", "DocumentTypeDV", "wfRow", "wfSize", "wfCaption"}
        Try
            ws.setUser(user)
            ws.setPass(pwd)
            ws.RootURL = url
            Dim values() As String = ws.getUserValues(fields)
            UserLongName = values(0)
            userRefId = values(1)
            DocumentTypeDV = values(2)
            wfRow = values(3)
            wfSize = values(4)
            wfCaption = values(5)
            For i = 0 To fields.Length - 1
                SaveSetting(appName, section, fields(i), values(i))
            Next
            SaveSetting(appName, section, "fetchMyUserData", "ok")
            Return True
        Catch ex As Exception
            MsgBox(My.Resources.Resource1.msgcheckconnection & vbCrLf & vbCrLf & My.Resources.Resource1.msgcheckconnectionerror & vbCrLf & ex.Message, MsgBoxStyle.Critical, header)
            Return False
        End Try
    End Function
End Module
