' Stand-in for the Word, Excel and PowerPoint object models, which cannot be had here: each
' application holds its active document, and a document is backed by a file on disk.
Namespace Microsoft.Office.Interop

    ''' <summary>
    ''' A document named by its full name: a path with a folder, a URL, or a bare name for one that
    ''' was never saved. Content holds changes not yet saved; Save writes them to the file.
    ''' </summary>
    Public MustInherit Class FileDocument
        Public Sub New(fullName As String)
            Me.FullName = fullName
        End Sub

        Public ReadOnly Property FullName As String
        Public Property Content As Byte()
        Public Property Saved As Boolean = True

        Public ReadOnly Property Path As String
            Get
                Dim i = FullName.LastIndexOfAny({"/"c, "\"c})
                Return If(i < 0, "", FullName.Substring(0, i))
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return FullName.Substring(FullName.LastIndexOfAny({"/"c, "\"c}) + 1)
            End Get
        End Property

        ''' <summary>A document that has no path yet cannot be saved (Office would ask for one).</summary>
        Public Sub Save()
            If Path = "" Then Throw New InvalidOperationException("Das Dokument hat noch keinen Speicherort.")
            If Content IsNot Nothing Then IO.File.WriteAllBytes(FullName, Content)
            Content = Nothing
            Saved = True
        End Sub
    End Class

    Namespace Word
        Public Class Application
            Public Property ActiveDocument As Document
        End Class

        Public Class Document
            Inherits FileDocument

            Public Sub New(fullName As String)
                MyBase.New(fullName)
            End Sub
        End Class
    End Namespace

    Namespace Excel
        Public Class Application
            Public Property ActiveWorkbook As Workbook
        End Class

        Public Class Workbook
            Inherits FileDocument

            Public Sub New(fullName As String)
                MyBase.New(fullName)
            End Sub
        End Class
    End Namespace

    Namespace PowerPoint
        Public Class Application
            Public Property ActivePresentation As Presentation
        End Class

        Public Class Presentation
            Inherits FileDocument

            Public Sub New(fullName As String)
                MyBase.New(fullName)
            End Sub

            Public Shadows Property Saved As Microsoft.Office.Core.MsoTriState
                Get
                    Return If(MyBase.Saved, Microsoft.Office.Core.MsoTriState.msoTrue, Microsoft.Office.Core.MsoTriState.msoFalse)
                End Get
                Set(value As Microsoft.Office.Core.MsoTriState)
                    MyBase.Saved = value <> Microsoft.Office.Core.MsoTriState.msoFalse
                End Set
            End Property
        End Class
    End Namespace
End Namespace
