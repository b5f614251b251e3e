' Part of the stand-in for Microsoft Word (see Application.vb): its documents.
' A document file is this stand-in's own XML, or for the Word 2007 formats the same XML as
' "document.xml" in a zip package (so such a file starts with PK\3\4, as a real one does):
'   <Document>
'     <Text>body text </Text><Text Bookmark="NAME">text under bookmark NAME</Text>
'     <Property Name="prop">value of custom document property prop</Property>
'     <Module Name="Macros">Sub setDocumentStart()
'     End Sub</Module>
'   </Document>
' Any other file is read as plain text. A template is such a file too.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.IO
Imports System.IO.Compression
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Xml.Linq

Public Class Documents
    Private ReadOnly _application As Application
    Friend ReadOnly Items As New List(Of Document)
    Friend Active As Document
    Private _added As Integer

    Friend Sub New(ByVal application As Application)
        _application = application
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property

    ''' <summary>
    ''' An open document by its full path (with either slash, in any case) or by its name.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As Document
        Get
            Dim doc As Document = Find(CStr(Index))
            If doc Is Nothing Then Throw New COMException("The requested member of the collection does not exist.", &H800A1735)
            Return doc
        End Get
    End Property

    Friend Function Find(ByVal name As String) As Document
        Dim fullName As String = Document.FullPath(name)
        Return If(Items.Find(Function(d) fullName.Equals(d.FullName, StringComparison.OrdinalIgnoreCase)), _
                  Items.Find(Function(d) name.Equals(d.Name, StringComparison.OrdinalIgnoreCase)))
    End Function

    ''' <summary>
    ''' A new document, blank or with the template's text, bookmarks and custom properties.
    ''' </summary>
    Public Function Add(Optional ByVal Template As Object = Nothing) As Document
        Dim doc As Document
        If Template Is Nothing OrElse CStr(Template) = "" Then
            doc = New Document(_application)
        Else
            If Not File.Exists(Document.FullPath(CStr(Template))) Then Throw New COMException("This file could not be found. (" & CStr(Template) & ")", &H800A1436)
            doc = Document.Load(_application, CStr(Template))
            doc.FullName = Nothing
        End If
        _added += 1
        doc.NewName = "Document" & _added
        doc.Format = doc.DefaultFormat
        Return Opened(doc)
    End Function

    Public Function Open(ByVal FileName As Object, Optional ByVal OpenAndRepair As Object = Nothing) As Document
        Dim fullName As String = Document.FullPath(CStr(FileName))
        Dim doc As Document = Items.Find(Function(d) fullName.Equals(d.FullName, StringComparison.OrdinalIgnoreCase))
        If doc Is Nothing Then
            If Not File.Exists(fullName) Then Throw New COMException("This file could not be found. (" & CStr(FileName) & ")", &H800A1436)
            doc = Document.Load(_application, fullName)
        End If
        Return Opened(doc)
    End Function

    Private Function Opened(ByVal doc As Document) As Document
        If Not Items.Contains(doc) Then Items.Add(doc)
        Active = doc
        Return doc
    End Function

    Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
        For Each doc As Document In Items.ToArray()
            doc.Close(SaveChanges)
        Next
    End Sub

    Friend Sub Remove(ByVal doc As Document)
        Items.Remove(doc)
        If Active Is doc Then Active = Items.LastOrDefault()
    End Sub
End Class

Public Class Document
    Private ReadOnly _application As Application
    Friend ReadOnly Parts As New List(Of Range)
    Friend ReadOnly Properties As New CustomDocumentProperties()
    Friend ReadOnly Modules As New List(Of VBComponent)
    Private ReadOnly _window As New Window()
    ''' <summary>
    ''' The file's full path; Nothing for a new document not yet saved, which goes by NewName.
    ''' </summary>
    Friend FullName As String
    Friend NewName As String
    ''' <summary>
    ''' The Word save format (WdSaveFormat) that Save writes.
    ''' </summary>
    Friend Format As Integer

    Public Property Saved As Boolean = True

    Friend Sub New(ByVal application As Application)
        _application = application
    End Sub

    ''' <summary>
    ''' Word takes either slash in a path.
    ''' </summary>
    Friend Shared Function FullPath(ByVal fileName As String) As String
        Return Path.GetFullPath(fileName.Replace("\"c, Path.DirectorySeparatorChar))
    End Function

    ''' <summary>
    ''' From Word 2007 on a new document is saved in the zipped format (wdFormatXMLDocument, 12),
    ''' before it in the Word document format (0).
    ''' </summary>
    Friend ReadOnly Property DefaultFormat As Integer
        Get
            Return If(_application.MajorVersion >= 12, 12, 0)
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return If(FullName Is Nothing, NewName, Path.GetFileName(FullName))
        End Get
    End Property

    Friend ReadOnly Property Text As String
        Get
            Return String.Concat(Parts.Select(Function(p) p.Text))
        End Get
    End Property

    Public ReadOnly Property Bookmarks As Bookmarks
        Get
            Return New Bookmarks(Me)
        End Get
    End Property

    Public ReadOnly Property CustomDocumentProperties As CustomDocumentProperties
        Get
            Return Properties
        End Get
    End Property

    Public ReadOnly Property Windows As Windows
        Get
            Return New Windows(_window)
        End Get
    End Property

    Public Sub Activate()
        _application.Documents.Active = Me
    End Sub

    Public Sub Save()
        If FullName Is Nothing Then Throw New COMException("The document has no file name yet; Word would ask for one.", &H80004005)
        Write(FullName, Format)
        Saved = True
    End Sub

    ''' <summary>
    ''' Without FileFormat the document keeps its format. Afterwards it is the document of the new file.
    ''' </summary>
    Public Sub SaveAs(ByVal FileName As Object, Optional ByVal FileFormat As Object = Nothing)
        Dim newFormat As Integer = If(FileFormat Is Nothing, Format, CInt(FileFormat))
        Write(FullPath(CStr(FileName)), newFormat)
        FullName = FullPath(CStr(FileName))
        Format = newFormat
        Saved = True
    End Sub

    ''' <summary>
    ''' Saves first only for wdSaveChanges (-1) when there are changes.
    ''' </summary>
    Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
        If SaveChanges IsNot Nothing AndAlso CInt(SaveChanges) = -1 AndAlso Not Saved Then Save()
        _application.Documents.Remove(Me)
    End Sub

    Private Sub Write(ByVal fileName As String, ByVal fileFormat As Integer)
        Select Case fileFormat
            Case 12 To 16 ' the Word 2007 document and template formats
                Using zip As New ZipArchive(File.Create(fileName), ZipArchiveMode.Create)
                    Using entry As Stream = zip.CreateEntry("document.xml").Open()
                        ToXml().Save(entry)
                    End Using
                End Using
            Case 2, 3, 4, 5, 7 ' the text formats
                File.WriteAllText(fileName, Text)
            Case Else ' Word document, template, XML; any other format (RTF, web page, PDF) in the same form
                ToXml().Save(fileName)
        End Select
    End Sub

    Private Function ToXml() As XDocument
        Return <?xml version="1.0" encoding="utf-8"?>
               <Document>
                   <%= From p In Parts Select <Text Bookmark=<%= p.Bookmark %>><%= p.Text %></Text> %>
                   <%= From p In Properties.Items Select <Property Name=<%= p.Name %>><%= CStr(p.Value) %></Property> %>
                   <%= From m In Modules Select <Module Name=<%= m.Name %>><%= m.CodeModule.Code %></Module> %>
               </Document>
    End Function

    Friend Shared Function Load(ByVal application As Application, ByVal fileName As String) As Document
        Dim document As New Document(application)
        document.FullName = FullPath(fileName)
        Dim bytes() As Byte = File.ReadAllBytes(document.FullName)
        Dim xml As XDocument = Nothing
        Try
            If bytes.Length >= 4 AndAlso bytes(0) = &H50 AndAlso bytes(1) = &H4B AndAlso bytes(2) = 3 AndAlso bytes(3) = 4 Then
                document.Format = 12
                Using zip As New ZipArchive(New MemoryStream(bytes)), entry As Stream = zip.GetEntry("document.xml").Open()
                    xml = XDocument.Load(entry, LoadOptions.PreserveWhitespace)
                End Using
            Else
                document.Format = 0
                xml = XDocument.Load(New MemoryStream(bytes), LoadOptions.PreserveWhitespace)
            End If
        Catch ex As System.Xml.XmlException
        End Try
        If xml Is Nothing OrElse xml.Root.Name <> "Document" Then
            document.Format = 2
            document.Parts.Add(New Range(document, System.Text.Encoding.UTF8.GetString(bytes), Nothing))
            Return document
        End If
        For Each e As XElement In xml.Root.<Text>
            document.Parts.Add(New Range(document, e.Value, e.@Bookmark))
        Next
        For Each e As XElement In xml.Root.<Property>
            document.Properties.Add(e.@Name, False, 4, e.Value)
        Next
        For Each e As XElement In xml.Root.<Module>
            document.Modules.Add(New VBComponent(e.@Name, e.Value))
        Next
        Return document
    End Function
End Class

''' <summary>
''' A stretch of a document's text, with the name of the bookmark over it if there is one.
''' </summary>
Public Class Range
    Private ReadOnly _document As Document
    Private _text As String
    Friend Bookmark As String

    Friend Sub New(ByVal document As Document, ByVal text As String, ByVal bookmark As String)
        _document = document
        _text = text
        Me.Bookmark = bookmark
    End Sub

    ''' <summary>
    ''' As in Word, replacing the text deletes the bookmark over it; the range then covers the new
    ''' text, so Bookmarks.Add can put the bookmark back.
    ''' </summary>
    Public Property Text As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
            Bookmark = Nothing
            _document.Saved = False
        End Set
    End Property
End Class

Public Class Bookmarks
    Implements IEnumerable
    Private ReadOnly _document As Document

    Friend Sub New(ByVal document As Document)
        _document = document
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Object) As Bookmark
        Get
            Dim part As Range = _document.Parts.Find(Function(p) CStr(Index).Equals(p.Bookmark, StringComparison.OrdinalIgnoreCase))
            If part Is Nothing Then Throw New COMException("The requested member of the collection does not exist.", &H800A1735)
            Return New Bookmark(part)
        End Get
    End Property

    ''' <summary>
    ''' A name marks one range only: adding it again moves it.
    ''' </summary>
    Public Function Add(ByVal Name As String, ByVal Range As Object) As Bookmark
        For Each part As Range In _document.Parts
            If Name.Equals(part.Bookmark, StringComparison.OrdinalIgnoreCase) Then part.Bookmark = Nothing
        Next
        Dim marked As Range = DirectCast(Range, Range)
        marked.Bookmark = Name
        Return New Bookmark(marked)
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _document.Parts.Where(Function(p) p.Bookmark IsNot Nothing).Select(Function(p) New Bookmark(p)).GetEnumerator()
    End Function
End Class

Public Class Bookmark
    Private ReadOnly _range As Range

    Friend Sub New(ByVal range As Range)
        _range = range
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return _range.Bookmark
        End Get
    End Property

    Public ReadOnly Property Range As Range
        Get
            Return _range
        End Get
    End Property
End Class

Public Class CustomDocumentProperties
    Implements IEnumerable
    Friend ReadOnly Items As New List(Of DocumentProperty)

    ''' <summary>
    ''' A name not there fails with Word's E_INVALIDARG, which .NET gives as ArgumentException.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As DocumentProperty
        Get
            Dim found As DocumentProperty = Items.Find(Function(p) p.Name.Equals(CStr(Index), StringComparison.OrdinalIgnoreCase))
            If found Is Nothing Then Throw New ArgumentException("Invalid procedure call or argument")
            Return found
        End Get
    End Property

    ''' <summary>
    ''' Type (msoPropertyType) and LinkToContent are not kept: a value is stored as text.
    ''' </summary>
    Public Function Add(ByVal Name As String, ByVal LinkToContent As Boolean, Optional ByVal Type As Object = Nothing, Optional ByVal Value As Object = Nothing) As DocumentProperty
        Dim added As New DocumentProperty(Name, Value)
        Items.Add(added)
        Return added
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Items.GetEnumerator()
    End Function
End Class

Public Class DocumentProperty
    Private ReadOnly _name As String

    Friend Sub New(ByVal name As String, ByVal value As Object)
        _name = name
        Me.Value = value
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return _name
        End Get
    End Property

    ''' <summary>
    ''' Changing it does not mark the document changed, as in Word.
    ''' </summary>
    Public Property Value As Object
End Class

Public Class Windows
    Private ReadOnly _window As Window

    Friend Sub New(ByVal window As Window)
        _window = window
    End Sub

    ''' <summary>
    ''' A document here has one window.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As Window
        Get
            If CInt(Index) <> 1 Then Throw New COMException("The requested member of the collection does not exist.", &H800A1735)
            Return _window
        End Get
    End Property
End Class

Public Class Window
    Public Property WindowState As Integer
End Class
