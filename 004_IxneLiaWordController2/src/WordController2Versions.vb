#Region " Imports "

Imports System.IO
Imports IxneLia.SharedCode2

#End Region

''' <summary>
''' Controller for Word 2003. Its documents already use the older binary format, so
''' downgradeDocument has nothing to convert.
''' </summary>
Public Class WordController2003
	Inherits WordController2

#Region " Overrides "

	Public Overrides Sub downgradeDocument(ByVal documentName As String)
		' There is nothing to do for 2003 since it is the previous version.
	End Sub

#End Region

#Region " Hooks "

	Protected Overrides Sub openCall(ByVal reportName As String)
		' Only the 2003 controller passes OpenAndRepair:=True, so Word tries to repair a
		' damaged file while opening it; the later controllers open by file name alone.
		_wordApplication.Documents.Open(reportName, OpenAndRepair:=True)
	End Sub

	''' <summary>
	''' Adds the standard file formats to the hashtable.
	''' </summary>
	''' <param name="fileFormats">The existing hashtable of file formats.</param>
	''' <remarks>This would be shared.</remarks>
	Protected Overrides Sub appendStandardFileFormats(ByRef fileFormats As Hashtable)
		' Hashtable.Add throws ArgumentException on a duplicate key, so the table passed in
		' must not already hold codes 0 to 11. These keys must stay in step with the cases in
		' getFileFormatExt.
		fileFormats.Add(0, "Word Document (doc)")
		fileFormats.Add(1, "Document Template (dot)")
		fileFormats.Add(2, "Plain Text (txt)")
		fileFormats.Add(3, "Text with layout (ans)")
		fileFormats.Add(4, "DOS Text (txt)")
		fileFormats.Add(5, "DOS Text with layout (ans)")
		fileFormats.Add(6, "Rich Text Format (rtf)")
		fileFormats.Add(7, "Encoded Text (txt)")
		fileFormats.Add(8, "Web Page (html)")
		fileFormats.Add(9, "Web Archive (html)")
		fileFormats.Add(10, "Web Page Filtered (html)")
		fileFormats.Add(11, "XML Document (xml)")
	End Sub

	''' <summary>
	''' Determines the extension that should be used when saving a report to disk.
	''' </summary>
	''' <param name="fileFormat">The report format</param>
	''' <returns>The extension that should be used to save the report of the given file format to disk.</returns>
	''' <remarks>This funcitonality would be shared.</remarks>
	''' <exception cref="Exception">An extension could not be identified for the output type.</exception>
	Protected Friend Overrides Function getFileFormatExt(ByVal fileFormat As Integer) As String
		' Declarations.
		Dim ext As String

		' Initializations.
		ext = ""

		' Based on the report format, determine a file extension to use when saving the file to disk.
		Select Case fileFormat
			' Several formats share an extension: 2, 4 and 7 give "txt", 3 and 5 give "ans",
			' and 8 to 10 give "html". The extension alone therefore does not identify the
			' format.
			Case 0 ' Word Document (doc)
				ext = "doc"
			Case 1 ' Document Template (dot)
				ext = "dot"
			Case 2 ' Plain Text (txt)
				ext = "txt"
			Case 3 ' Text with layout (ans)
				ext = "ans"
			Case 4 ' DOS Text (txt)
				ext = "txt"
			Case 5 ' DOS Text with layout (ans)
				ext = "ans"
			Case 6 ' Rich Text Format (rtf)
				ext = "rtf"
			Case 7 ' Encoded Text (txt)
				ext = "txt"
			Case 8 ' Web Page (html)
				ext = "html"
			Case 9 ' Web Archive (html)
				ext = "html"
			Case 10 ' Web Page Filtered (html)
				ext = "html"
			Case 11 ' XML Document (xml)
				ext = "xml"
		End Select

		' If no extension has been identified, search through the installed FileConverters to find one.
		If ext.Equals("") Then
			' Reached only for codes that have no case above. An unknown code with no
			' converter that can save it ends in the exception below; for example, 12 gives
			' "No extension exists for reportFormat (12)".
			For Each fileConverter As Object In _wordApplication.FileConverters
				' fileConverter is late bound (As Object), so CanSave, SaveFormat and
				' Extensions are resolved at run time. The loop does not stop at a match, so
				' when several converters can save this format the last one in the collection
				' sets the extension.
				If fileConverter.CanSave AndAlso fileFormat = fileConverter.SaveFormat Then
					ext = fileConverter.Extensions
				End If
			Next
		End If

		' If we're still left with an extension == "", throw an exception.
		If ext.Equals("") Then Throw New Exception("No extension exists for reportFormat (" & fileFormat & ")")

		' Return value.
		getFileFormatExt = ext
	End Function

#End Region

End Class

''' <summary>
''' Controller for Word 2007. It matches the 2010 controller except for its log text.
''' </summary>
Public Class WordController2007
	Inherits WordController2

#Region " Overrides "

	''' <summary>
	''' Saves the document as format 0 under the same name, leaving Word's open documents as
	''' they were found.
	''' </summary>
	Public Overrides Sub downgradeDocument(ByVal documentName As String)
		Log.logEvent("Begin Word 2007 downconversion...")

		' The report is in the new format, down-convert to Word 97 - Word 2003 format.
		Dim documentInitiallyOpen As Boolean = documentOpen(documentName)

		' Down-convert the new format to Word 97 - Word 2003 format.
		If documentInitiallyOpen Then
			' FileFormat 0 is the code listed as "Word Document (doc)" in
			' appendStandardFileFormats, and saving under documentName overwrites the file in
			' place. The document is looked up by its scrubbed name while SaveAs gets the full
			' documentName.
			_wordApplication.Documents.Item(FileUtil.ScrubFileName(documentName)).SaveAs(FileName:=documentName, FileFormat:=0)
		Else
			' A document that was not open is opened only for this save and closed again, so
			' the caller finds it in the same open state as before.
			openDocument(documentName)
			Try
				_wordApplication.Documents.Item(FileUtil.ScrubFileName(documentName)).SaveAs(FileName:=documentName, FileFormat:=0)
			Finally
				closeDocument(documentName)
			End Try
		End If

		' Written only when the save succeeded; an exception from SaveAs skips this line.
		Log.logEvent("End Word 2007 downconversion.")
	End Sub

#End Region

#Region " Hooks "

	''' <summary>
	''' Unlike the 2003 controller, no repair is requested on open.
	''' </summary>
	Protected Overrides Sub openCall(ByVal reportName As String)
		_wordApplication.Documents.Open(FileName:=reportName)
	End Sub

	''' <summary>
	''' Adds the standard file formats to the hashtable.
	''' </summary>
	''' <param name="fileFormats">The existing hashtable of file formats.</param>
	''' <remarks>This would be shared.</remarks>
	Protected Overrides Sub appendStandardFileFormats(ByRef fileFormats As Hashtable)
		' Hashtable.Add throws on a duplicate key, so the table passed in must not already
		' hold codes 0 to 11.
		fileFormats.Add(0, "Word Document (doc)")
		fileFormats.Add(1, "Document Template (dot)")
		fileFormats.Add(2, "Plain Text (txt)")
		fileFormats.Add(3, "Text with layout (ans)")
		fileFormats.Add(4, "DOS Text (txt)")
		fileFormats.Add(5, "DOS Text with layout (ans)")
		fileFormats.Add(6, "Rich Text Format (rtf)")
		fileFormats.Add(7, "Encoded Text (txt)")
		fileFormats.Add(8, "Web Page (html)")
		fileFormats.Add(9, "Web Archive (html)")
		fileFormats.Add(10, "Web Page Filtered (html)")
		fileFormats.Add(11, "XML Document (xml)")
	End Sub

	''' <summary>
	''' Determines the extension that should be used when saving a report to disk.
	''' </summary>
	''' <param name="fileFormat">The report format</param>
	''' <returns>The extension that should be used to save the report of the given file format to disk.</returns>
	''' <remarks>This funcitonality would be shared.</remarks>
	''' <exception cref="Exception">An extension could not be identified for the output type.</exception>
	Protected Friend Overrides Function getFileFormatExt(ByVal fileFormat As Integer) As String
		' Declarations.
		Dim ext As String

		' Initializations.
		ext = ""

		' Based on the report format, determine a file extension to use when saving the file to disk.
		Select Case fileFormat
			Case 0 ' Word Document (doc)
				ext = "doc"
			Case 1 ' Document Template (dot)
				ext = "dot"
			Case 2 ' Plain Text (txt)
				ext = "txt"
			Case 3 ' Text with layout (ans)
				ext = "ans"
			Case 4 ' DOS Text (txt)
				ext = "txt"
			Case 5 ' DOS Text with layout (ans)
				ext = "ans"
			Case 6 ' Rich Text Format (rtf)
				ext = "rtf"
			Case 7 ' Encoded Text (txt)
				ext = "txt"
			Case 8 ' Web Page (html)
				ext = "html"
			Case 9 ' Web Archive (html)
				ext = "html"
			Case 10 ' Web Page Filtered (html)
				ext = "html"
			Case 11 ' XML Document (xml)
				ext = "xml"
		End Select

		' If no extension has been identified, search through the installed FileConverters to find one.
		If ext.Equals("") Then
			' The last saving converter that matches wins, since the loop does not exit early.
			For Each fileConverter As Object In _wordApplication.FileConverters
				If fileConverter.CanSave AndAlso fileFormat = fileConverter.SaveFormat Then
					ext = fileConverter.Extensions
				End If
			Next
		End If

		' If we're still left with an extension == "", throw an exception.
		If ext.Equals("") Then Throw New Exception("No extension exists for reportFormat (" & fileFormat & ")")

		' Return value.
		getFileFormatExt = ext
	End Function

#End Region

End Class

''' <summary>
''' Controller for Word 2010. It matches the 2007 controller except for its log text.
''' </summary>
Public Class WordController2010
	Inherits WordController2

#Region " Overrides "

	Public Overrides Sub downgradeDocument(ByVal documentName As String)
		Log.logEvent("Begin Word 2010 downconversion...")

		' The report is in the new format, down-convert to Word 97 - Word 2003 format.
		Dim documentInitiallyOpen As Boolean = documentOpen(documentName)

		' Down-convert the new format to Word 97 - Word 2003 format.
		If documentInitiallyOpen Then
			' Format 0 is "Word Document (doc)"; saving under documentName overwrites the file
			' in place.
			_wordApplication.Documents.Item(FileUtil.ScrubFileName(documentName)).SaveAs(FileName:=documentName, FileFormat:=0)
		Else
			' Opened only for the save and closed again, so the open state is unchanged.
			openDocument(documentName)
			Try
				_wordApplication.Documents.Item(FileUtil.ScrubFileName(documentName)).SaveAs(FileName:=documentName, FileFormat:=0)
			Finally
				closeDocument(documentName)
			End Try
		End If

		Log.logEvent("End Word 2010 downconversion.")
	End Sub

#End Region

#Region " Hooks "

	Protected Overrides Sub openCall(ByVal reportName As String)
		_wordApplication.Documents.Open(FileName:=reportName)
	End Sub

	''' <summary>
	''' Adds the standard file formats to the hashtable.
	''' </summary>
	''' <param name="fileFormats">The existing hashtable of file formats.</param>
	''' <remarks>This would be shared.</remarks>
	Protected Overrides Sub appendStandardFileFormats(ByRef fileFormats As Hashtable)
		' Hashtable.Add throws on a duplicate key, so the table passed in must not already
		' hold codes 0 to 11.
		fileFormats.Add(0, "Word Document (doc)")
		fileFormats.Add(1, "Document Template (dot)")
		fileFormats.Add(2, "Plain Text (txt)")
		fileFormats.Add(3, "Text with layout (ans)")
		fileFormats.Add(4, "DOS Text (txt)")
		fileFormats.Add(5, "DOS Text with layout (ans)")
		fileFormats.Add(6, "Rich Text Format (rtf)")
		fileFormats.Add(7, "Encoded Text (txt)")
		fileFormats.Add(8, "Web Page (html)")
		fileFormats.Add(9, "Web Archive (html)")
		fileFormats.Add(10, "Web Page Filtered (html)")
		fileFormats.Add(11, "XML Document (xml)")
	End Sub

	''' <summary>
	''' Determines the extension that should be used when saving a report to disk.
	''' </summary>
	''' <param name="fileFormat">The report format</param>
	''' <returns>The extension that should be used to save the report of the given file format to disk.</returns>
	''' <remarks>This funcitonality would be shared.</remarks>
	''' <exception cref="Exception">An extension could not be identified for the output type.</exception>
	Protected Friend Overrides Function getFileFormatExt(ByVal fileFormat As Integer) As String
		' Declarations.
		Dim ext As String

		' Initializations.
		ext = ""

		' Based on the report format, determine a file extension to use when saving the file to disk.
		Select Case fileFormat
			Case 0 ' Word Document (doc)
				ext = "doc"
			Case 1 ' Document Template (dot)
				ext = "dot"
			Case 2 ' Plain Text (txt)
				ext = "txt"
			Case 3 ' Text with layout (ans)
				ext = "ans"
			Case 4 ' DOS Text (txt)
				ext = "txt"
			Case 5 ' DOS Text with layout (ans)
				ext = "ans"
			Case 6 ' Rich Text Format (rtf)
				ext = "rtf"
			Case 7 ' Encoded Text (txt)
				ext = "txt"
			Case 8 ' Web Page (html)
				ext = "html"
			Case 9 ' Web Archive (html)
				ext = "html"
			Case 10 ' Web Page Filtered (html)
				ext = "html"
			Case 11 ' XML Document (xml)
				ext = "xml"
		End Select

		' If no extension has been identified, search through the installed FileConverters to find one.
		If ext.Equals("") Then
			' The last saving converter that matches wins, since the loop does not exit early.
			For Each fileConverter As Object In _wordApplication.FileConverters
				If fileConverter.CanSave AndAlso fileFormat = fileConverter.SaveFormat Then
					ext = fileConverter.Extensions
				End If
			Next
		End If

		' If we're still left with an extension == "", throw an exception.
		If ext.Equals("") Then Throw New Exception("No extension exists for reportFormat (" & fileFormat & ")")

		' Return value.
		getFileFormatExt = ext
	End Function

#End Region

End Class

''' <summary>
''' Controller for Word 2016. It is the only one that lists format 17 as PDF.
''' </summary>
Public Class WordController2016
	Inherits WordController2

#Region " Overrides "

	Public Overrides Sub downgradeDocument(ByVal documentName As String)
		Log.logEvent("Begin Word 2016 downconversion...")

		' The report is in the new format, down-convert to Word 97 - Word 2003 format.
		Dim documentInitiallyOpen As Boolean = documentOpen(documentName)

		' Down-convert the new format to Word 97 - Word 2003 format.
		If documentInitiallyOpen Then
			' Format 0 is "Word Document (doc)"; saving under documentName overwrites the file
			' in place.
			_wordApplication.Documents.Item(FileUtil.ScrubFileName(documentName)).SaveAs(FileName:=documentName, FileFormat:=0)
		Else
			' Opened only for the save and closed again, so the open state is unchanged.
			openDocument(documentName)
			Try
				_wordApplication.Documents.Item(FileUtil.ScrubFileName(documentName)).SaveAs(FileName:=documentName, FileFormat:=0)
			Finally
				closeDocument(documentName)
			End Try
		End If

		Log.logEvent("End Word 2016 downconversion.")
	End Sub

#End Region

#Region " Hooks "

	Protected Overrides Sub openCall(ByVal reportName As String)
		_wordApplication.Documents.Open(FileName:=reportName)
	End Sub

	''' <summary>
	''' Adds the standard file formats to the hashtable.
	''' </summary>
	''' <param name="fileFormats">The existing hashtable of file formats.</param>
	''' <remarks>This would be shared.</remarks>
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
		fileFormats.Add(9, "Web Archive (html)")
		fileFormats.Add(10, "Web Page Filtered (html)")
		fileFormats.Add(11, "XML Document (xml)")
		' Codes 12 to 16 are not listed. In the other controllers, 17 has no case and falls
		' through to the converter search.
		fileFormats.Add(17, "PDF (pdf)")
	End Sub

	''' <summary>
	''' Determines the extension that should be used when saving a report to disk.
	''' </summary>
	''' <param name="fileFormat">The report format</param>
	''' <returns>The extension that should be used to save the report of the given file format to disk.</returns>
	''' <remarks>This funcitonality would be shared.</remarks>
	''' <exception cref="Exception">An extension could not be identified for the output type.</exception>
	Protected Friend Overrides Function getFileFormatExt(ByVal fileFormat As Integer) As String
		' Declarations.
		Dim ext As String

		' Initializations.
		ext = ""

		' Based on the report format, determine a file extension to use when saving the file to disk.
		Select Case fileFormat
			Case 0 ' Word Document (doc)
				ext = "doc"
			Case 1 ' Document Template (dot)
				ext = "dot"
			Case 2 ' Plain Text (txt)
				ext = "txt"
			Case 3 ' Text with layout (ans)
				ext = "ans"
			Case 4 ' DOS Text (txt)
				ext = "txt"
			Case 5 ' DOS Text with layout (ans)
				ext = "ans"
			Case 6 ' Rich Text Format (rtf)
				ext = "rtf"
			Case 7 ' Encoded Text (txt)
				ext = "txt"
			Case 8 ' Web Page (html)
				ext = "html"
			Case 9 ' Web Archive (html)
				ext = "html"
			Case 10 ' Web Page Filtered (html)
				ext = "html"
			Case 11 ' XML Document (xml)
				ext = "xml"
			' Must match the 17 added in appendStandardFileFormats.
			Case 17 ' PDF (pdf)
				ext = "pdf"
		End Select

		' If no extension has been identified, search through the installed FileConverters to find one.
		If ext.Equals("") Then
			' The last saving converter that matches wins, since the loop does not exit early.
			For Each fileConverter As Object In _wordApplication.FileConverters
				If fileConverter.CanSave AndAlso fileFormat = fileConverter.SaveFormat Then
					ext = fileConverter.Extensions
				End If
			Next
		End If

		' If we're still left with an extension == "", throw an exception.
		If ext.Equals("") Then Throw New Exception("No extension exists for reportFormat (" & fileFormat & ")")

		' Return value.
		getFileFormatExt = ext
	End Function

#End Region

End Class

''' <summary>
''' Controller for Word 2013, which opens, saves and downgrades documents as Word 2010 does.
''' </summary>
Public Class WordController2013
	Inherits WordController2010
End Class
