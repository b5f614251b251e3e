Imports System.Xml

Public Class XmlUtil

   ''' <summary>
   ''' Selectors for the getAs argument of getXmlElement.
   ''' </summary>
   Public Shared GET_AS_XML As Int32 = 0
   Public Shared GET_AS_TEXT As Int32 = 1

   Public Shared Function getXmlElement(ByVal innerXml As String, ByVal elementName As String, ByVal index As Int32, ByVal getAs As Int32) As String

      Dim value As String
      Dim xmlDocument As New XmlDocument
      xmlDocument.LoadXml(innerXml)

      ' Matches descendants at any depth, in document order; index is zero-based.
      Dim xmlElements As XmlNodeList = xmlDocument.GetElementsByTagName(elementName)

      ' An index equal to the match count gives an empty string; this includes index 0 when
      ' nothing matches.
      If xmlElements.Count = index Then
         Return ""
      Else
         ' For "<patient><mrn>01</mrn><lastName>Doe</lastName></patient>", GET_AS_XML gives
         ' "<mrn>01</mrn><lastName>Doe</lastName>" and GET_AS_TEXT gives "01Doe".
         If getAs = GET_AS_XML Then
            value = xmlElements.Item(index).InnerXml
         Else
            value = xmlElements.Item(index).InnerText
         End If

         Return value
      End If

   End Function

   ''Adds an element to xml for each report element where elementValuesByReportId contains a value
   ''for the report, based on the reportid. If the element is already there, it is updated rather
   ''than re-added.
   Public Shared Function setReportElement(ByVal xml As String, ByVal elementName As String, ByVal elementValuesByReportId As Hashtable) As String

      Dim xmlDocument As New XmlDocument
      xmlDocument.LoadXml(xml)
      Dim reports As XmlNodeList = xmlDocument.GetElementsByTagName("report")
      Dim reportid As String
      Dim elementValue As String

      For Each report As XmlNode In reports

         reportid = getChildNodeElementValue(report.ChildNodes(), "reportid")
         ' Reports with no reportid child, or an empty one, are skipped.
         If Not reportid.Equals("") Then

            ''get value for reportid from the elementValuesByReportId hashtable and add
            ''to xml if element not already there or modify existing element value.
            elementValue = elementValuesByReportId.Item(reportid)
            ' Hashtable returns Nothing for a missing key, and in VB an empty string also equals
            ' Nothing, so a report with no value or an empty value is left unchanged. Keys must be
            ' the reportid text as strings, such as "2".
            If Not elementValue = Nothing Then
               If elementExists(report.ChildNodes(), elementName) Then
                  updateChildNodeElement(report.ChildNodes(), elementName, elementValue)
               Else
                  addChildNodeElement(xmlDocument, report, elementName, elementValue)
               End If
            End If
         End If
      Next

      Return xmlDocument.OuterXml

   End Function

   Private Shared Sub addChildNodeElement(ByRef xmlDoc As XmlDocument, ByRef xmlNode As XmlNode, ByVal elementName As String, ByVal value As String)

      Dim elementNode As XmlElement = xmlDoc.CreateElement(elementName)
      elementNode.InnerText = value
      ' The new element goes after all existing children.
      xmlNode.AppendChild(elementNode)

   End Sub

   ''loop through childNodes of a report element and get the value for the element with matching elementName
   Public Shared Function getChildNodeElementValue(ByVal xmlNodes As XmlNodeList, ByVal elementName As String) As String

      ' Only direct children are searched. If the name repeats, the last match wins, and "" is
      ' returned when none matches.
      Dim elementValue As String = ""

      For Each xmlNode As XmlNode In xmlNodes
         If xmlNode.Name.Equals(elementName) Then
            elementValue = xmlNode.InnerText
         End If
      Next
      Return elementValue

   End Function

   Private Shared Sub updateChildNodeElement(ByRef xmlNodes As XmlNodeList, ByVal elementName As String, ByVal value As String)

      ' Every direct child with this name is updated, not just the first.
      For Each xmlNode As XmlNode In xmlNodes
         If xmlNode.Name.Equals(elementName) Then
            xmlNode.InnerText = value
         End If
      Next

   End Sub

   ''Checks to see if the element (elementName) with the matching value (the value passed in) already exists
   Private Shared Function elementExists(ByVal xmlNodes As XmlNodeList, ByVal elementName As String, ByVal value As String) As Boolean

      ' True only when both the name and the text match.
      For Each xmlNode As XmlNode In xmlNodes
         If xmlNode.Name.Equals(elementName) Then
            If xmlNode.InnerText.Equals(value) Then
               Return True
            End If
         End If
      Next
      Return False

   End Function
   ''Checks to see if the element (elementName) already exists
   Private Shared Function elementExists(ByVal xmlNodes As XmlNodeList, ByVal elementName As String) As Boolean

      For Each xmlNode As XmlNode In xmlNodes
         If xmlNode.Name.Equals(elementName) Then
            Return True
         End If
      Next
      Return False

   End Function


End Class
