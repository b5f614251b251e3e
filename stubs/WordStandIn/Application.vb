' Stand-in for Microsoft Word's automation object, ProgID "Word.Application", which the Word
' controller (004) creates with CreateObject and drives by late binding. Word is not here: this
' holds only the members the controller calls. Documents are files of this stand-in's own format
' (Document.vb); macros are found in the modules of those files but their VBA is not run; printing
' writes the document's text to a file.
' Settings, section [Word] of IxneLia.SharedCode2.Config:
'   Version      the version Word reports; default 16.0
'   StartupPath  Word's startup folder; default <ApplicationData>/Microsoft/Word/STARTUP
'   Printers     the printers there are, comma separated, the first one the default; default Printer
'   PrintFolder  a print goes to <PrintFolder>/<printer>/<document name>-<n>.txt;
'                default <temp>/WordStandIn/Prints
Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports IxneLia.SharedCode2
Imports Microsoft.VisualBasic

<ProgId("Word.Application")> _
Public Class Application
    Private ReadOnly _documents As Documents
    Private ReadOnly _options As New Options()
    ' Word loads the templates in its startup folder as global templates when it starts.
    Private ReadOnly _startupTemplates As New List(Of Document)
    Private _activePrinter As String
    Private _running As Boolean = True

    Public Property Visible As Boolean
    Public Property WindowState As Integer

    Public Sub New()
        _documents = New Documents(Me)
        _activePrinter = Printers()(0)
        Dim startup As String = _options.DefaultFilePath(8)
        Directory.CreateDirectory(startup)
        For Each template As String In Directory.GetFiles(startup, "*.dot*")
            _startupTemplates.Add(Document.Load(Me, template))
        Next
    End Sub

    Private Shared Function Printers() As String()
        Return Config.getSetting("Word", "Printers", "Printer").Split(","c).Select(Function(p) p.Trim()).ToArray()
    End Function

    ''' <summary>
    ''' After Quit the object answers as one whose Word has gone.
    ''' </summary>
    Private Sub CheckRunning()
        If Not _running Then Throw New COMException("The RPC server is unavailable.", &H800706BA)
    End Sub

    Public ReadOnly Property Name As String
        Get
            CheckRunning()
            Return "Microsoft Word"
        End Get
    End Property

    Public ReadOnly Property Version As String
        Get
            Return Config.getSetting("Word", "Version", "16.0")
        End Get
    End Property

    Public ReadOnly Property Options As Options
        Get
            Return _options
        End Get
    End Property

    Public ReadOnly Property Documents As Documents
        Get
            CheckRunning()
            Return _documents
        End Get
    End Property

    Public ReadOnly Property ActiveDocument As Document
        Get
            CheckRunning()
            If _documents.Active Is Nothing Then Throw New COMException("This command is not available because no document is open.", &H800A1098)
            Return _documents.Active
        End Get
    End Property

    ''' <summary>
    ''' The name of a printer in the Printers setting; another name fails.
    ''' </summary>
    Public Property ActivePrinter As String
        Get
            Return _activePrinter
        End Get
        Set(ByVal value As String)
            Dim printer As String = Printers().FirstOrDefault(Function(p) p.Equals(value, StringComparison.OrdinalIgnoreCase))
            If printer Is Nothing Then Throw New COMException("There is a printer error: no printer " & value & ".", &H80004005)
            _activePrinter = printer
        End Set
    End Property

    Public ReadOnly Property WordBasic As WordBasic
        Get
            Return New WordBasic(Me)
        End Get
    End Property

    ''' <summary>
    ''' Prints the document FileName (open or on disk), else the active one, to the active printer:
    ''' its text goes to a new file in that printer's folder under the PrintFolder setting.
    ''' </summary>
    Public Sub PrintOut(Optional ByVal Background As Object = Nothing, Optional ByVal Append As Object = Nothing, _
                        Optional ByVal Copies As Object = Nothing, Optional ByVal Pages As Object = Nothing, _
                        Optional ByVal PrintToFile As Object = Nothing, Optional ByVal Collate As Object = Nothing, _
                        Optional ByVal FileName As Object = Nothing, Optional ByVal ManualDuplexPrint As Object = Nothing)
        CheckRunning()
        Dim printed As Document
        If FileName Is Nothing Then
            printed = ActiveDocument
        Else
            printed = If(_documents.Find(CStr(FileName)), Document.Load(Me, CStr(FileName)))
        End If
        Dim folder As String = Path.Combine(Config.getSetting("Word", "PrintFolder", Path.Combine(Path.GetTempPath(), "WordStandIn", "Prints")), _activePrinter)
        Directory.CreateDirectory(folder)
        Dim n As Integer = 1
        While File.Exists(Path.Combine(folder, printed.Name & "-" & n & ".txt"))
            n += 1
        End While
        File.WriteAllText(Path.Combine(folder, printed.Name & "-" & n & ".txt"), printed.Text)
    End Sub

    ''' <summary>
    ''' Word runs a macro of a startup template or an open document. The stand-in cannot run VBA: it
    ''' finds the Sub or Function and returns Nothing; a name no module defines fails as in Word.
    ''' </summary>
    Public Function Run(ByVal MacroName As String) As Object
        CheckRunning()
        For Each project As VBProject In VBE.VBProjects
            For Each component As VBComponent In project.VBComponents
                If component.CodeModule.DefinesMacro(MacroName) Then Return Nothing
            Next
        Next
        Throw New COMException("Unable to run the specified macro", &H80020003)
    End Function

    ''' <summary>
    ''' Closes the documents (saving them only for wdSaveChanges, -1) and ends this Word.
    ''' </summary>
    Public Sub Quit(Optional ByVal SaveChanges As Object = Nothing)
        _documents.Close(SaveChanges)
        _running = False
    End Sub

    ''' <summary>
    ''' One project per startup template and per open document.
    ''' </summary>
    Public ReadOnly Property VBE As VBE
        Get
            Return New VBE(_startupTemplates.Concat(_documents.Items).Select(Function(d) New VBProject(d)).ToList())
        End Get
    End Property

    ''' <summary>
    ''' No converters are installed besides Word's own formats.
    ''' </summary>
    Public ReadOnly Property FileConverters As Object()
        Get
            Return New Object() {}
        End Get
    End Property

    Friend ReadOnly Property MajorVersion As Integer
        Get
            Return CInt(Conversion.Val(Version))
        End Get
    End Property
End Class

Public Class Options
    Public Property AutoFormatAsYouTypeReplaceQuotes As Boolean = True
    Public Property AutoFormatAsYouTypeReplaceSymbols As Boolean = True
    Public Property AutoFormatReplaceQuotes As Boolean = True
    Public Property AutoFormatReplaceSymbols As Boolean = True

    ''' <summary>
    ''' Only wdStartupPath (8) is kept here.
    ''' </summary>
    Public ReadOnly Property DefaultFilePath(ByVal Path As Integer) As String
        Get
            If Path <> 8 Then Throw New COMException("Value out of range", &H800A1200)
            Return Config.getSetting("Word", "StartupPath", IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Microsoft", "Word", "STARTUP"))
        End Get
    End Property
End Class

Public Class WordBasic
    Private ReadOnly _application As Application

    Friend Sub New(ByVal application As Application)
        _application = application
    End Sub

    ''' <summary>
    ''' Sets Word's printer; there is no system default printer here to leave alone.
    ''' </summary>
    Public Sub FilePrintSetup(ByVal Printer As String, Optional ByVal DoNotSetAsSysDefault As Object = Nothing)
        _application.ActivePrinter = Printer
    End Sub
End Class

Public Class VBE
    Private ReadOnly _projects As List(Of VBProject)

    Friend Sub New(ByVal projects As List(Of VBProject))
        _projects = projects
    End Sub

    Public ReadOnly Property VBProjects As List(Of VBProject)
        Get
            Return _projects
        End Get
    End Property
End Class

Public Class VBProject
    Private ReadOnly _document As Document

    Friend Sub New(ByVal document As Document)
        _document = document
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return IO.Path.GetFileNameWithoutExtension(_document.Name)
        End Get
    End Property

    ''' <summary>
    ''' vbext_pp_none: no project here is locked.
    ''' </summary>
    Public ReadOnly Property Protection As Integer
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property VBComponents As List(Of VBComponent)
        Get
            Return _document.Modules
        End Get
    End Property
End Class

''' <summary>
''' A standard module (vbext_ct_StdModule, 1) of a document or template.
''' </summary>
Public Class VBComponent
    Private ReadOnly _name As String
    Private ReadOnly _codeModule As CodeModule

    Friend Sub New(ByVal name As String, ByVal code As String)
        _name = name
        _codeModule = New CodeModule(code)
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property Type As Integer
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property CodeModule As CodeModule
        Get
            Return _codeModule
        End Get
    End Property
End Class

Public Class CodeModule
    Friend ReadOnly Code As String

    Friend Sub New(ByVal code As String)
        Me.Code = code
    End Sub

    Private ReadOnly Property AllLines As String()
        Get
            Return Code.Replace(vbCr, "").Split(CChar(vbLf))
        End Get
    End Property

    Public ReadOnly Property CountOfLines As Integer
        Get
            Return AllLines.Length
        End Get
    End Property

    Public ReadOnly Property Lines(ByVal StartLine As Integer, ByVal Count As Integer) As String
        Get
            Return String.Join(vbCrLf, AllLines.Skip(StartLine - 1).Take(Count))
        End Get
    End Property

    Friend Function DefinesMacro(ByVal name As String) As Boolean
        Return Regex.IsMatch(Code, "^\s*((Public|Private)\s+)?(Sub|Function)\s+" & Regex.Escape(name) & "\s*(\(|$)", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
    End Function
End Class
