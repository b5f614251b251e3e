''' <summary>
''' Implements the Word controller for Word 2000 and Word XP, which the factory maps to this one
''' class, so the shared version property decides at run time whether the extra XP formats are
''' offered. It opens documents by path alone and lists the built-in save formats by numeric code.
''' It also resolves a save format code to a file extension, falling back to Word's installed file
''' converters for codes it does not list.
''' </summary>
Public Class WordControllerXP
    Inherits WordController2


    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub downgradeDocument(ByVal documentName As String)

    End Sub

    Protected Overrides Sub openCall(ByVal reportName As String)
        ' Passes only the file name, so Word's default open options apply.
        _wordApplication.Documents.Open(reportName)
    End Sub
    ''' <summary>
    ''' Keys are the numeric save format codes that getFileFormatExt resolves. Hashtable.Add throws
    ''' if the caller's table already holds one of these keys.
    ''' </summary>
    Protected Overrides Sub appendStandardFileFormats(ByRef fileFormats As Hashtable)

        fileFormats.Add(0, "Word Document (doc)")
        fileFormats.Add(1, "Document Template (dot)")
        fileFormats.Add(2, "Plain Text (txt)")
        fileFormats.Add(3, "Text with layout (ans)")
        fileFormats.Add(4, "DOS Text (txt)")
        fileFormats.Add(5, "DOS Text with layout (ans)")
        fileFormats.Add(6, "Rich Text Format (rtf)")
        fileFormats.Add(7, "Encoded Text (txt)")
        fileFormats.Add(8, "Web Page (html)")
        ' Codes 9 and 10 are added only under Word XP, matching the extra extension case in
        ' getFileFormatExt.
        Select Case officeVersion
            Case Enumerations.OfficeVersion.OfficeXP
                fileFormats.Add(9, "Web Archive (html)")
                fileFormats.Add(10, "Web Page Filtered (html)")
        End Select
    End Sub

    Protected Friend Overrides Function getFileFormatExt(ByVal fileFormat As Integer) As String
        Dim sExt As String = ""

        Select Case fileFormat
            Case 0
                sExt = "doc"
            Case 1
                sExt = "dot"
            Case 2
                sExt = "txt"
            Case 3
                sExt = "ans"
            Case 4
                sExt = "txt"
            Case 5
                sExt = "ans"
            Case 6
                sExt = "rtf"
            Case 7
                sExt = "txt"
            Case 8
                sExt = "html"
        End Select

        ' Codes 9 and 10 resolve to html only under Word XP; under Word 2000 they fall through to
        ' the converter scan.
        Select Case officeVersion
            Case Enumerations.OfficeVersion.OfficeXP
                Select Case fileFormat
                    Case 9, 10
                        sExt = "html"
                End Select
        End Select

        If sExt.Equals("") Then
            ' Scans Word's converters for codes outside the built-in list. The loop does not stop
            ' at the first match, so the last converter that can save in that format wins, and its
            ' Extensions value is returned as Word gives it.
            For Each fileConverter In _wordApplication.FileConverters
                If fileConverter.CanSave AndAlso fileFormat = fileConverter.SaveFormat Then
                    sExt = fileConverter.Extensions
                End If
            Next
        End If

        ' Throws when neither the table nor any converter yields an extension, for example code 9
        ' under Word 2000 with no matching converter.
        If sExt.Equals("") Then
            Throw New Exception("No extension exists for reportFormat (" & fileFormat & ")")
        End If

        Return sExt
    End Function

End Class
