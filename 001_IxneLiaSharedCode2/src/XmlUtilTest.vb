' NUnit fixture for XmlUtil. It uses inline XML with no whitespace between elements, so serialized
' output can be compared as an exact string. It covers reading one element as markup or as text,
' adding or updating a child element in each report from a Hashtable keyed by reportid text, and
' reading a direct child value from each report.
Imports NUnit.Framework
Imports System.Xml
Imports IxneLia.SharedCode2.XmlUtil

<TestFixture()> _
Public Class XmlUtilTest

   <Test()> Public Sub getXmlElementAsXml()
      Dim xml As String = "<report><patient><mrn>01</mrn><lastName>Doe</lastName><firstName>Jane</firstName></patient></report>"
      Dim expectedElementValue As String = "<mrn>01</mrn><lastName>Doe</lastName><firstName>Jane</firstName>"
      ' getXmlElement takes element 0 among all "patient" elements in document order. With
      ' GET_AS_XML it returns that element's InnerXml, which is the child markup without the
      ' patient tags themselves.
      Assert.AreEqual(expectedElementValue, getXmlElement(xml, "patient", 0, GET_AS_XML))
   End Sub

   <Test()> Public Sub getXmlElementAsText()
      Dim xml As String = "<report><patient><mrn>01</mrn><lastName>Doe</lastName><firstName>Jane</firstName></patient></report>"
      ' GET_AS_TEXT returns InnerText, which joins the text of all descendants in order with no
      ' separator, as the expected string shows.
      Dim expectedElementValue As String = "01DoeJane"
      Assert.AreEqual(expectedElementValue, getXmlElement(xml, "patient", 0, GET_AS_TEXT))
   End Sub

   ''' <summary>
   ''' Report 1 has no Hashtable entry, so Item returns Nothing and that report is left unchanged.
   ''' Report 2 maps to "failure" and has no status child, so one is created.
   ''' </summary>
   <Test()> Public Sub setReportElement_elementDoesNotExist()

      Dim xml As String = "<root>" & _
          "<report>" & _
              "<reportid>1</reportid>" & _
              "<filename>aamt-1.doc</filename>" & _
          "</report>" & _
          "<report>" & _
              "<transaccount>aamt</transaccount>" & _
              "<reportid>2</reportid>" & _
              "<filename>aamt-2.doc</filename>" & _
          "</report>" & _
      "</root>"

      ' AppendChild puts the new status after the last existing child, which is why status ends
      ' report 2 even though reportid is not that report's first child.
      Dim expectedXml As String = "<root>" & _
          "<report>" & _
              "<reportid>1</reportid>" & _
              "<filename>aamt-1.doc</filename>" & _
          "</report>" & _
          "<report>" & _
              "<transaccount>aamt</transaccount>" & _
              "<reportid>2</reportid>" & _
              "<filename>aamt-2.doc</filename>" & _
              "<status>failure</status>" & _
          "</report>" & _
      "</root>"

      ' Keys are strings because reportid is read as InnerText. A boxed Integer 2 would not match
      ' the key "2".
      Dim elementValuesByReportId As New Hashtable
      elementValuesByReportId.Add("2", "failure")
      ' The result is the document's OuterXml. The input had no XML declaration, so the result has
      ' none either.
      Dim returnedXml As String = setReportElement(xml, "status", elementValuesByReportId)
      Assert.AreEqual(expectedXml, returnedXml)

   End Sub


   ''' <summary>
   ''' Both reports have a value, so a status element is appended to each. The insertion order (2
   ''' before 1) does not matter, because reports are visited in document order and each one is
   ''' looked up by key.
   ''' </summary>
   <Test()> Public Sub setReportElement_elementDoesNotExist2()

      Dim xml As String = "<root>" & _
                      "<report>" & _
                          "<reportid>1</reportid>" & _
                          "<filename>aamt-1.doc</filename>" & _
                      "</report>" & _
                      "<report>" & _
                          "<transaccount>aamt</transaccount>" & _
                          "<reportid>2</reportid>" & _
                          "<filename>aamt-2.doc</filename>" & _
                      "</report>" & _
                  "</root>"

      Dim expectedXml As String = "<root>" & _
          "<report>" & _
              "<reportid>1</reportid>" & _
              "<filename>aamt-1.doc</filename>" & _
              "<status>success</status>" & _
          "</report>" & _
          "<report>" & _
              "<transaccount>aamt</transaccount>" & _
              "<reportid>2</reportid>" & _
              "<filename>aamt-2.doc</filename>" & _
              "<status>failure</status>" & _
          "</report>" & _
      "</root>"

      Dim elementValuesByReportId As New Hashtable
      elementValuesByReportId.Add("2", "failure")
      elementValuesByReportId.Add("1", "success")

      Dim returnedXml As String = setReportElement(xml, "status", elementValuesByReportId)
      Assert.AreEqual(expectedXml, returnedXml)

   End Sub

   ''' <summary>
   ''' Both reports already hold a status element, so the two-argument elementExists returns true.
   ''' updateChildNodeElement then overwrites the InnerText in place instead of appending a second
   ''' element, and status keeps its last-child position.
   ''' </summary>
   <Test()> Public Sub setReportElement_elementExists()

      Dim xml As String = "<root>" & _
                      "<report>" & _
                          "<reportid>1</reportid>" & _
                          "<filename>aamt-1.doc</filename>" & _
                          "<status>whatever</status>" & _
                      "</report>" & _
                      "<report>" & _
                          "<transaccount>aamt</transaccount>" & _
                          "<reportid>2</reportid>" & _
                          "<filename>aamt-2.doc</filename>" & _
                          "<status>whatever2004</status>" & _
                      "</report>" & _
                  "</root>"

      Dim expectedXml As String = "<root>" & _
          "<report>" & _
              "<reportid>1</reportid>" & _
              "<filename>aamt-1.doc</filename>" & _
              "<status>success</status>" & _
          "</report>" & _
          "<report>" & _
              "<transaccount>aamt</transaccount>" & _
              "<reportid>2</reportid>" & _
              "<filename>aamt-2.doc</filename>" & _
              "<status>failure</status>" & _
          "</report>" & _
      "</root>"

      Dim elementValuesByReportId As New Hashtable
      elementValuesByReportId.Add("2", "failure")
      elementValuesByReportId.Add("1", "success")

      ' If a report held two status children, both would get the new value, because the update
      ' loop does not stop at the first match.
      Dim returnedXml As String = setReportElement(xml, "status", elementValuesByReportId)
      Assert.AreEqual(expectedXml, returnedXml)

   End Sub

   ''' <summary>
   ''' getChildNodeElementValue looks only at the direct children it is given, so elements nested
   ''' inside patient or dictating are never candidates. When several direct children match, the
   ''' last one wins.
   ''' </summary>
   <Test()> Public Sub getChildNodeElementValue_Test()
      Dim xml As String = "<root>" & _
                      "<report>" & _
                          "<transaccount>aamt</transaccount>" & _
                          "<reportid>1</reportid>" & _
                          "<filename>aamt-1.doc</filename>" & _
                          "<patient>" & _
                              "<mrn>01</mrn>" & _
                              "<lastName>Doe</lastName>" & _
                              "<firstName>Jane</firstName>" & _
                          "</patient>" & _
                          "<dictating>" & _
                              "<firstName>Dick</firstName>" & _
                              "<lastName>Wad</lastName>" & _
                          "</dictating>" & _
                          "<worktype>" & _
                              "<name>Slow</name>" & _
                          "</worktype>" & _
                      "</report>" & _
                      "<report>" & _
                          "<transaccount>aamt</transaccount>" & _
                          "<reportid>2</reportid>" & _
                          "<filename>aamt-2.doc</filename>" & _
                          "<patient>" & _
                              "<mrn>301</mrn>" & _
                              "<lastName>Brown</lastName>" & _
                              "<firstName>Bobby</firstName>" & _
                          "</patient>" & _
                          "<dictating>" & _
                              "<firstName>P</firstName>" & _
                              "<lastName>Diddy</lastName>" & _
                          "</dictating>" & _
                          "<worktype>" & _
                              "<name>Gansta</name>" & _
                          "</worktype>" & _
                          "<status>test</status>" & _
                      "</report>" & _
                  "</root>"

      Dim xmlDocument As New XmlDocument
      xmlDocument.LoadXml(xml)
      ' GetElementsByTagName lists reports in document order, so index 0 holds the first report's
      ' reportid.
      Dim reports As XmlNodeList = xmlDocument.GetElementsByTagName("report")
      Dim reportids As New ArrayList

      For Each report As XmlNode In reports
         reportids.Add(getChildNodeElementValue(report.ChildNodes(), "reportid"))
      Next

      Assert.AreEqual("1", reportids(0))
      Assert.AreEqual("2", reportids(1))

   End Sub

   ''' <summary>
   ''' With no reportid child, the default empty string is returned for each report.
   ''' setReportElement skips any report whose reportid comes back empty.
   ''' </summary>
   <Test()> Public Sub getChildNodeElementValue_NoReportId()
      Dim xml As String = "<root>" & _
                         "<report>" & _
                             "<transaccount>aamt</transaccount>" & _
                             "<filename>aamt-1.doc</filename>" & _
                             "<patient>" & _
                                 "<mrn>01</mrn>" & _
                                 "<lastName>Doe</lastName>" & _
                                 "<firstName>Jane</firstName>" & _
                             "</patient>" & _
                             "<dictating>" & _
                                 "<firstName>Dick</firstName>" & _
                                 "<lastName>Wad</lastName>" & _
                             "</dictating>" & _
                             "<worktype>" & _
                                 "<name>Slow</name>" & _
                             "</worktype>" & _
                         "</report>" & _
                         "<report>" & _
                             "<transaccount>aamt</transaccount>" & _
                             "<filename>aamt-2.doc</filename>" & _
                             "<patient>" & _
                                 "<mrn>301</mrn>" & _
                                 "<lastName>Brown</lastName>" & _
                                 "<firstName>Bobby</firstName>" & _
                             "</patient>" & _
                             "<dictating>" & _
                                 "<firstName>P</firstName>" & _
                                 "<lastName>Diddy</lastName>" & _
                             "</dictating>" & _
                             "<worktype>" & _
                                 "<name>Gansta</name>" & _
                             "</worktype>" & _
                             "<status>test</status>" & _
                         "</report>" & _
                     "</root>"

      Dim xmlDocument As New XmlDocument
      xmlDocument.LoadXml(xml)
      Dim reports As XmlNodeList = xmlDocument.GetElementsByTagName("report")
      Dim reportids As New ArrayList

      For Each report As XmlNode In reports
         reportids.Add(getChildNodeElementValue(report.ChildNodes(), "reportid"))
      Next

      Assert.AreEqual("", reportids(0))
      Assert.AreEqual("", reportids(1))

   End Sub

End Class
