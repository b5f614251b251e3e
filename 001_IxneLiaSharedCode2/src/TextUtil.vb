' Provides shared string helpers: a blank check, removal of CR/LF pairs, HTML comments and tags,
' fitting text into a WinForms label with an ellipsis, converting dates to and from an M/d/yyyy
' text form, and mapping Nothing to an empty string. RemoveAllHTML calls RemoveCartridgeReturns
' and RemoveHTMLComments before it applies its tag regex. FitTextToLabel measures through
' GetTextSize again after each cut. All members are Shared and keep no state, and TextUtilTest
' checks the string helpers with NUnit.
Imports System.Drawing
Imports NUnit.Framework

Public Class TextUtil

    ''' <summary>
    ''' Only the space character counts as blank, so a tab or other whitespace makes the result
    ''' False. An empty string returns True because the loop never runs.
    ''' </summary>
    Public Shared Function IsBlank(ByVal text As String) As Boolean
        Dim i As Integer
        For i = 0 To text.Length - 1
            If text.Chars(i) <> " " Then
                Return False
            End If
        Next i
        Return True
    End Function

    ''' <summary>
    ''' Removes only a CR followed by an LF, so a lone CR or a lone LF stays in the text. Example:
    ''' "A" &amp; CrLf &amp; "B" becomes "AB".
    ''' </summary>
    Public Shared Function RemoveCartridgeReturns(ByVal text As String) As String
        Return text.Replace(Chr(13) & Chr(10), "")
    End Function

    ''' <summary>
    ''' Each pass finds the first "&lt;!--" and the first "--&gt;" and uses Replace to remove every
    ''' occurrence of the exact text between them, both markers included. The loop ends when no
    ''' "&lt;!--" remains. Example: for "a&lt;!--x--&gt;b", begIdx is 1 and endIdx is 6, so the
    ''' length 6 - 1 + 3 = 8 removes "&lt;!--x--&gt;" and leaves "ab".
    ''' </summary>
    Public Shared Function RemoveHTMLComments(ByVal htmlText As String) As String
        Dim result As String = ""

        While htmlText.IndexOf("<!--") <> -1
            Dim begIdx As Integer = htmlText.IndexOf("<!--")
            Dim endIdx As Integer = htmlText.IndexOf("-->")
            htmlText = htmlText.Replace(htmlText.Substring(begIdx, endIdx - begIdx + 3), "")
        End While


        Return htmlText

    End Function

    ''' <summary>
    ''' The steps run in a fixed order: CR/LF pairs first, then comments, then the tag regex, so a
    ''' '&gt;' inside a comment cannot end a tag match early. Any failure is rethrown as a new
    ''' Exception whose message starts with "HTML text is not valid." and which keeps the original
    ''' exception as InnerException.
    ''' </summary>
    Public Shared Function RemoveAllHTML(ByVal htmlText As String) As String
        Try

            htmlText = RemoveCartridgeReturns(htmlText)
            htmlText = RemoveHTMLComments(htmlText)

            ' Matches from '<' to the next '>' that is not inside a quoted run, so an attribute
            ' such as title="a>b" is removed whole. The backreference \1 makes a quoted run close
            ' only on the same quote character it opened with.
            Dim myRegex As New System.Text.RegularExpressions.Regex("<(?:[^>'""]|(['""]).*?\1)*>")
            Dim result As String = myRegex.Replace(htmlText, "")

            myRegex = Nothing

            Return RemoveCartridgeReturns(result)

        Catch ex As Exception
            Throw New Exception("HTML text is not valid. " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Measures with the label's own Font on a Graphics created from the label, and the Using block
    ''' disposes that Graphics before the size is returned.
    ''' </summary>
    Public Shared Function GetTextSize(ByVal text As String, ByRef theLabel As System.Windows.Forms.Label) As SizeF
        Using g As Graphics = theLabel.CreateGraphics
            Dim result As SizeF = g.MeasureString(text, theLabel.Font)
            Return result
        End Using
    End Function

    ''' <summary>
    ''' Cuts one character at a time from the end until the text fits the label width less offset
    ''' and less the ellipsis width, then appends "...". Example: with a label width of 100, an
    ''' offset of 10 and an ellipsis 12 wide, the text must measure at most 78. Text that already
    ''' fits comes back unchanged, with no ellipsis.
    ''' </summary>
    Public Shared Function FitTextToLabel(ByVal text As String, ByRef theLabel As System.Windows.Forms.Label, Optional ByVal offset As Integer = 0) As String

        ' The ellipsis is measured once and appended only after the loop, so its width is held
        ' back in every comparison.
        Dim ellipsisWidth As Integer = CInt(GetTextSize("...", theLabel).Width)
        Dim originalTextSize As SizeF
        originalTextSize = GetTextSize(text, theLabel)

        If (originalTextSize.Width) > theLabel.Width - offset - ellipsisWidth Then
            ' The empty check ends the loop when even one character is too wide, so the result can
            ' be just "...".
            While Not text = "" And originalTextSize.Width > theLabel.Width - offset - ellipsisWidth
                text = text.Remove(text.Length - 1, 1)
                originalTextSize = GetTextSize(text, theLabel)
            End While
            text = text & "..."
        End If

        Return text
    End Function

    ''' <summary>
    ''' Convert date to string representation normaly used in the US. (M/d/yyyy HH:mm:ss)
    ''' </summary>
    ''' <param name="theDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DateToStringUS(ByVal theDate As Date) As String
        Dim result As String = ""

        ' Month and day are written without leading zeros, and the year is written in full.
        result = theDate.Month.ToString & "/" & theDate.Day.ToString & "/" & theDate.Year.ToString

        result &= " "
        ' TimeOfDay is a TimeSpan, so ToString gives hh:mm:ss with leading zeros. It adds a
        ' seven-digit fraction when the time has a sub-second part.
        result &= theDate.TimeOfDay.ToString

        Return result
    End Function

    ''' <summary>
    ''' Parses the "M/d/yyyy H:m:s" form that DateToStringUS writes, and the time part may be left
    ''' out. Any time part that is absent keeps the zero value taken from Date.MinValue. Every
    ''' failure is caught and written to the console, and the default DateTime is returned instead
    ''' of an exception.
    ''' </summary>
    Public Shared Function StringToDate(ByVal USDateString As String) As DateTime
        Dim dtResult As DateTime
        Dim szMonth As String = ""
        Dim szDay As String = ""
        Dim szYear As String = ""
        Dim szHour As String = CStr(Date.MinValue.Hour)
        Dim szMinute As String = CStr(Date.MinValue.Minute)
        Dim szSecond As String = CStr(Date.MinValue.Second)

        Dim szDate As String = ""
        Dim szTime As String = ""

        Try
            Console.WriteLine(USDateString)
            ' An empty separator array splits on whitespace. With three or more parts neither Case
            ' matches, so szDate stays empty, indexing aszTemp(1) then throws, and the catch
            ' returns the default DateTime.
            Dim aszDate() As String = USDateString.Split(New Char() {})
            Select Case aszDate.Length
                Case 0
                    'No date passed in, so set to dMinDate
                    Return dtResult
                Case 1
                    'Assume that just the date passed in, so no time to be set
                    szDate = aszDate(0)
                Case 2
                    'Assume both date and time passed in
                    szDate = aszDate(0)
                    szTime = aszDate(1)
            End Select

            'Split date
            Dim aszTemp() As String = szDate.Split(New Char() {"/"c})
            szMonth = aszTemp(0)
            szDay = aszTemp(1)
            szYear = aszTemp(2)

            If Not szTime = "" Then
                ' Hour, minute and second are filled only as far as they are present: "14:30"
                ' gives 14, 30 and the default 0 seconds.
                aszTemp = szTime.Split(New Char() {":"c})
                If aszTemp.Length > 0 Then szHour = aszTemp(0)
                If aszTemp.Length > 1 Then szMinute = aszTemp(1)
                If aszTemp.Length > 2 Then szSecond = aszTemp(2)
            End If

            ' An out-of-range part, such as month 13, throws here and goes to the catch.
            dtResult = New DateTime(CInt(szYear), CInt(szMonth), CInt(szDay), CInt(szHour), CInt(szMinute), CInt(szSecond))
        Catch ex As Exception
            Console.WriteLine("USDateString: " & USDateString & " -- " & szMonth & "/" & szDay & "/" & szYear & " " & szHour & ":" & szMinute & ":" & szSecond & " ::: " & ex.ToString)
        End Try

        Return dtResult
    End Function

    ''' <summary> 
    ''' Checks a string for presence of the lastChar at the end. If it is, chops off
    ''' the lastChar. This can be used for removing a trailing slash in a web service URL.  
    ''' </summary> 
    ''' <param name="originalText">Text that is being evaluated</param> 
    ''' <param name="lastChar">Character that is being searched for at the end of the string passed in.</param> 
    ''' <returns>A copy of the string passed in without the trailing unwanted character.</returns> 
    Public Shared Function RemoveLastChar(ByVal originalText As String, ByVal lastChar As String) As String
        ' Nothing becomes an empty string rather than an exception. One character is cut only when
        ' the text ends with lastChar, and only one is cut whatever the length of lastChar: "d:\"
        ' with "\" gives "d:".
        If originalText Is Nothing Then Return ""
        If originalText.EndsWith(lastChar) Then
            originalText = originalText.Substring(0, originalText.Length - 1)
        End If
        Return originalText
    End Function

    ''' <summary>
    ''' Short hand wrapper to the NothingToBlank function.
    ''' </summary>
    ''' <param name="myString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function N2B(ByVal myString As String) As String
        Return NothingToBlank(myString)
    End Function

    ''' <summary>
    ''' Allows strings to be converted from nothing to blank.
    ''' </summary> 
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NothingToBlank(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        Else
            Return value
        End If
    End Function

#Region "Test Methods"

End Class

''' <summary>
''' NUnit fixture covering IsBlank, RemoveCartridgeReturns, RemoveAllHTML, N2B and RemoveLastChar.
''' </summary>
<TestFixture()> _
Public Class TextUtilTest

    <Test()> _
    Public Sub IsBlank()
        Assert.IsTrue(TextUtil.IsBlank(""))
        Assert.IsTrue(TextUtil.IsBlank(" "))
        Assert.IsTrue(TextUtil.IsBlank("  "))
        Assert.IsFalse(TextUtil.IsBlank("a"))
        Assert.IsFalse(TextUtil.IsBlank(" a"))
        Assert.IsFalse(TextUtil.IsBlank("a "))
        Assert.IsFalse(TextUtil.IsBlank(" a "))
    End Sub

    <Test()> _
    Public Sub RemoveCarriageReturns()
        Assert.AreEqual(TextUtil.RemoveCartridgeReturns(Chr(13) & Chr(10)), "")
        Assert.AreEqual(TextUtil.RemoveCartridgeReturns(Chr(13) & Chr(10) & "A"), "A")
        Assert.AreEqual(TextUtil.RemoveCartridgeReturns("A" & Chr(13) & Chr(10)), "A")
        Assert.AreEqual(TextUtil.RemoveCartridgeReturns(Chr(13) & Chr(10) & "A" & Chr(13) & Chr(10)), "A")
    End Sub

    <Test()> _
    Public Sub RemoveAllHTML()
        ' Traces the whole chain: the CR/LF pairs go first, then "<!--comments-->", then the two
        ' tags, which leaves "asdf".
        Assert.AreEqual(TextUtil.RemoveAllHTML(Chr(13) & Chr(10) & "<html>asdf</html>" & Chr(13) & Chr(10) & "<!--comments-->"), "asdf")
    End Sub

    <Test()> _
    Public Sub N2B()
        Assert.AreEqual(TextUtil.N2B(Nothing), "")
        Assert.AreEqual(TextUtil.N2B(""), "")
        Assert.AreEqual(TextUtil.N2B("asdf"), "asdf")
    End Sub

    <Test()> _
    Public Sub testRemoveLastChar()
        Assert.AreEqual(TextUtil.RemoveLastChar("", "\"), "")
        Assert.AreEqual(TextUtil.RemoveLastChar("\", "\"), "")
        Assert.AreEqual(TextUtil.RemoveLastChar("d:\", "\"), "d:")
        Assert.AreEqual(TextUtil.RemoveLastChar("d:\program files\", "\"), "d:\program files")
        Assert.AreEqual(TextUtil.RemoveLastChar(Nothing, "\"), "")
    End Sub

#End Region

End Class
