Namespace My.Resources
    
    '''<summary>
    '''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class Resource1
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DoRISOfficeAddInMain.Resource1", GetType(Resource1).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Icon ähnlich wie (Symbol).
        '''</summary>
        Public Shared ReadOnly Property addprocessfile() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("addprocessfile", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Icon ähnlich wie (Symbol).
        '''</summary>
        Public Shared ReadOnly Property copydocumenttoclipboard() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("copydocumenttoclipboard", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Icon ähnlich wie (Symbol).
        '''</summary>
        Public Shared ReadOnly Property doris_vb() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("doris_vb", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Anlage zum Prozess hinzufügen ähnelt.
        '''</summary>
        Public Shared ReadOnly Property labeldorisaddprocess() As String
            Get
                Return ResourceManager.GetString("labeldorisaddprocess", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Dokument in die Zwischenablage kopieren ähnelt.
        '''</summary>
        Public Shared ReadOnly Property labeldoriscopydocumenttoclipboard() As String
            Get
                Return ResourceManager.GetString("labeldoriscopydocumenttoclipboard", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Startseite ähnelt.
        '''</summary>
        Public Shared ReadOnly Property labeldorishome() As String
            Get
                Return ResourceManager.GetString("labeldorishome", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Neues Dokument ähnelt.
        '''</summary>
        Public Shared ReadOnly Property labeldorisnewdocument() As String
            Get
                Return ResourceManager.GetString("labeldorisnewdocument", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Neur Prozess starten ähnelt.
        '''</summary>
        Public Shared ReadOnly Property labeldorisnewprocess() As String
            Get
                Return ResourceManager.GetString("labeldorisnewprocess", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Einstellungen ähnelt.
        '''</summary>
        Public Shared ReadOnly Property labeldorissettings() As String
            Get
                Return ResourceManager.GetString("labeldorissettings", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Bitte wählen Sie zuerst ein Anhang aus ähnelt.
        '''</summary>
        Public Shared ReadOnly Property msgattachmentnotselected() As String
            Get
                Return ResourceManager.GetString("msgattachmentnotselected", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Bitte überprüfen Sie Ihre Einstellungen, beziehungsweise Ihre Internetverbindung ähnelt.
        '''</summary>
        Public Shared ReadOnly Property msgcheckconnection() As String
            Get
                Return ResourceManager.GetString("msgcheckconnection", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Fehler bei der Übertragung. Siehe Eigenschaft &quot;errorLine&quot;. Prüfen Sie ob Ihre Einstellungen OK sind. ähnelt.
        '''</summary>
        Public Shared ReadOnly Property msgcheckconnectionerror() As String
            Get
                Return ResourceManager.GetString("msgcheckconnectionerror", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Bitte wählen Sie zunächst eine E-Mail aus ähnelt.
        '''</summary>
        Public Shared ReadOnly Property msgemailnotselected() As String
            Get
                Return ResourceManager.GetString("msgemailnotselected", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die linienfehler ähnelt.
        '''</summary>
        Public Shared ReadOnly Property msgerrorline() As String
            Get
                Return ResourceManager.GetString("msgerrorline", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Fehler beim Start der Übertragung. Siehe Eigenschaft &quot;errorLine&quot; ähnelt.
        '''</summary>
        Public Shared ReadOnly Property msgerrorstarthiredemtion() As String
            Get
                Return ResourceManager.GetString("msgerrorstarthiredemtion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Fehler beim Kopieren des Dokuments in die Zwischenablage ähnelt.
        '''</summary>
        Public Shared ReadOnly Property msgfailurecopydocumenttoclipboard() As String
            Get
                Return ResourceManager.GetString("msgfailurecopydocumenttoclipboard", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Fehler beim Anlegen des neuen Prozesses mit Dokument ähnelt.
        '''</summary>
        Public Shared ReadOnly Property msgfailurecreatenewprocesswithdocument() As String
            Get
                Return ResourceManager.GetString("msgfailurecreatenewprocesswithdocument", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Fehler beim Senden der Datei. Siehe Eigenschaft &quot;errorLine&quot; ähnelt.
        '''</summary>
        Public Shared ReadOnly Property msgfailureline() As String
            Get
                Return ResourceManager.GetString("msgfailureline", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Fehler beim Anlegen des neuen Dokuments ähnelt.
        '''</summary>
        Public Shared ReadOnly Property msgfailurenewdocument() As String
            Get
                Return ResourceManager.GetString("msgfailurenewdocument", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Fehler beim Anlegen des neuen Dokuments zum Prozess hinzufügen. Siehe Eigenschaft &quot;errorLine&quot; ähnelt.
        '''</summary>
        Public Shared ReadOnly Property msgfailurenewdocumentoprocessfile() As String
            Get
                Return ResourceManager.GetString("msgfailurenewdocumentoprocessfile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Rufen Sie zuerst ein geöffnetes Dokument auf ähnelt.
        '''</summary>
        Public Shared ReadOnly Property msgfileisnothing() As String
            Get
                Return ResourceManager.GetString("msgfileisnothing", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Ihr Dokument wurde nicht gespeichert, brechen Sie die Übertragung ab! ähnelt.
        '''</summary>
        Public Shared ReadOnly Property msgfilenotsaved() As String
            Get
                Return ResourceManager.GetString("msgfilenotsaved", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Ihre Lizenz ist nicht gültig-unzulässig-falsch! ähnelt.
        '''</summary>
        Public Shared ReadOnly Property msgplausiinvalidlicence() As String
            Get
                Return ResourceManager.GetString("msgplausiinvalidlicence", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Ihre Lizenz ist abgelaufen (
        ''')!
        '''Bitte 
        '''</summary>
        Public Shared ReadOnly Property msgplausilicenceexired1() As String
            Get
                Return ResourceManager.GetString("msgplausilicenceexired1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die wenden Sie sich bitte an Ihren Administrator ähnelt.
        '''</summary>
        Public Shared ReadOnly Property msgplausilicenceexired2() As String
            Get
                Return ResourceManager.GetString("msgplausilicenceexired2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Ihre Lizenz enthält nicht alle notwendigen Informationen. Bitte wenden Sie sich an Ihren Administrator! ähnelt.
        '''</summary>
        Public Shared ReadOnly Property msgplausimissinginformation() As String
            Get
                Return ResourceManager.GetString("msgplausimissinginformation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Ihre Lizenz ist nicht verfügbar.
        '''Bitte wählen Sie die Einstellungen und fragen Sie Ihre Lizenz an. ähnelt.
        '''</summary>
        Public Shared ReadOnly Property msgplausimissinglicence() As String
            Get
                Return ResourceManager.GetString("msgplausimissinglicence", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Icon ähnlich wie (Symbol).
        '''</summary>
        Public Shared ReadOnly Property newfile() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("newfile", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Icon ähnlich wie (Symbol).
        '''</summary>
        Public Shared ReadOnly Property newprocessfile() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("newprocessfile", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Icon ähnlich wie (Symbol).
        '''</summary>
        Public Shared ReadOnly Property settings() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("settings", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Wählen Sie zunächst einen Prozess aus, um ein neues Dokument zum Prozess hinzufügen. ähnelt.
        '''</summary>
        Public Shared ReadOnly Property supertipdorisaddprocess() As String
            Get
                Return ResourceManager.GetString("supertipdorisaddprocess", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Kopieren des aktuellen geöffneten Dokument in die Zwischenablage. ähnelt.
        '''</summary>
        Public Shared ReadOnly Property supertipdoriscopydocumenttoclipboard() As String
            Get
                Return ResourceManager.GetString("supertipdoriscopydocumenttoclipboard", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Hier bekommen Sie Informationen zu DoRIS.com ähnelt.
        '''</summary>
        Public Shared ReadOnly Property supertipdorishome() As String
            Get
                Return ResourceManager.GetString("supertipdorishome", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Greifen Sie auf Ihr Dokument mit DoRIS.com zu. Kopieren der Eigenschaften in den Prozess. ähnelt.
        '''</summary>
        Public Shared ReadOnly Property supertipdorisnewdocument() As String
            Get
                Return ResourceManager.GetString("supertipdorisnewdocument", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Starten Sie einen neuen Prozess aus DoRIS.com ähnelt.
        '''</summary>
        Public Shared ReadOnly Property supertipdorisnewprocess() As String
            Get
                Return ResourceManager.GetString("supertipdorisnewprocess", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Ändern der Einstellungen für diese Gruppe Add-In. ähnelt.
        '''</summary>
        Public Shared ReadOnly Property supertipdorissettings() As String
            Get
                Return ResourceManager.GetString("supertipdorissettings", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
