' Gathers XML helpers: building nodes on an XmlDocument, loading a document from a file, reading
' attributes with an empty-string fallback, saving a document and running XSLT transforms. The
' three TransformXML overloads differ only in how the source document and parameters arrive; each
' loads the stylesheet into a new XslCompiledTransform and hands off to InternalPerformTransform,
' which returns the output as a string.
Option Compare Text
Option Explicit On
Imports System.IO
Imports System.Xml
Imports System.Xml.Xsl
Imports System.Xml.XPath

Module modXmlUtil


    'Add XML Attribute Node
    Public Function xmlAddAttribute(ByVal xmlDoc As XmlDocument, ByVal xmlParent As XmlElement, ByVal attrName As String, ByVal attrValue As String)
        Dim xmlAttr As XmlAttribute

        xmlAttr = xmlDoc.CreateAttribute(attrName)
        xmlAttr.Value = attrValue
        xmlParent.SetAttributeNode(xmlAttr)

        Return xmlAttr
    End Function


    Public Function xmlAddElement(ByVal xmlDoc As XmlDocument, ByVal xmlParent As XmlNode, ByVal sElementName As String, ByVal sInnerText As String) As XmlNode


        ' The function name doubles as the local variable holding the new element; InnerText is
        ' escaped when written, so characters such as < stay text.
        xmlAddElement = xmlDoc.CreateElement(sElementName)
        xmlAddElement.InnerText = sInnerText
        xmlParent.AppendChild(xmlAddElement)

        Return xmlAddElement
    End Function

    'Add XML Element Node
    Public Function xmlAddElement(ByVal xmlDoc As XmlDocument, ByVal xmlParent As XmlNode, ByVal sElementName As String) As XmlNode
        Dim xmlElm As XmlElement

        xmlElm = xmlDoc.CreateElement(sElementName)
        xmlParent.AppendChild(xmlElm)

        Return xmlElm
    End Function

    Public Sub CloseXMLDDoc()

        Try

            oXMLDoc = Nothing


        Catch ex As Exception

        End Try
    End Sub


    Public Function LoadXMLFile(ByVal sXMLFile As String) As XmlDocument
        Dim xmlDoc As XmlDocument
        xmlDoc = New XmlDocument()
        ' With no resolver, external DTDs and entities referenced by the file are not fetched.
        xmlDoc.XmlResolver = Nothing
        Try
            ' A missing file and a parse failure both return Nothing, so callers cannot tell them
            ' apart.
            If My.Computer.FileSystem.FileExists(sXMLFile) Then
                xmlDoc.Load(sXMLFile)
                Return xmlDoc
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    'Get XML node attribute values
    Public Function GetXmlAttribute(ByVal xmlCurrNode As XmlNode, ByVal sAttributeName As String) As String
        Dim sAttributeValue As String = String.Empty
        Try
            ' A missing attribute makes GetNamedItem return Nothing; the resulting exception is
            ' swallowed and String.Empty comes back, as for an empty attribute.
            sAttributeValue = xmlCurrNode.Attributes.GetNamedItem(sAttributeName).Value.ToString()
        Catch ex As Exception
        End Try
        Return sAttributeValue
    End Function

    'Get XML node attribute values
    Public Function GetXmlAttribute(ByVal xNode As XPathNavigator, ByVal sAttributeName As String) As String
        Dim sAttributeValue As String = String.Empty
        Try
            ' The empty namespace argument matches only attributes without a namespace; an absent
            ' attribute yields String.Empty.
            sAttributeValue = xNode.GetAttribute(sAttributeName, "").ToString()
        Catch ex As Exception
        End Try
        Return sAttributeValue
    End Function

    Public Sub WriteXmlToFile(ByVal sFileName As String, ByVal xmlDoc As XmlDocument)
        ' StreamWriter overwrites any existing file, and the XmlTextWriter adds no indentation.
        Using oStreamWriter As StreamWriter = New StreamWriter(sFileName)
            Dim oTxtWriter As New XmlTextWriter(oStreamWriter)
            xmlDoc.WriteTo(oTxtWriter)
        End Using
    End Sub

    Public Function TransformXML(ByVal sXMLDoc As String, ByVal sXSLTDoc As String, ByVal xslArgList As XsltArgumentList) As String

        Dim sReturn As String
        Dim xmlDoc As XmlDocument
        Dim oXslTran As New XslCompiledTransform()

        xmlDoc = New XmlDocument
        xmlDoc.XmlResolver = Nothing
        ' sXMLDoc is a path or URI to load, not XML text.
        xmlDoc.Load(sXMLDoc)

        oXslTran.Load(sXSLTDoc)

        sReturn = InternalPerformTransform(xmlDoc, oXslTran, xslArgList)

        Return sReturn
    End Function

    Public Function TransformXML(ByVal xmlDoc As XmlDocument, ByVal sXSLTDoc As String, ByVal ParamArray args() As Object) As String

        Dim sResult As String
        Dim oXslTran As New XslCompiledTransform()

        Dim xslArgList As XsltArgumentList = BuildXsltArgList(args)

        oXslTran.Load(sXSLTDoc)

        sResult = InternalPerformTransform(xmlDoc, oXslTran, xslArgList)

        Return sResult
    End Function

    Public Function TransformXML(ByVal xmlDoc As XmlDocument, ByVal sXSLTDoc As String, ByVal xslArgList As XsltArgumentList) As String

        Dim sResult As String
        Dim oXslTran As New XslCompiledTransform

        oXslTran.Load(sXSLTDoc)

        sResult = InternalPerformTransform(xmlDoc, oXslTran, xslArgList)

        Return sResult
    End Function

    Private Function BuildXsltArgList(ByVal args() As Object) As XsltArgumentList
        Dim xslArgList As New XsltArgumentList
        Dim i As Integer

        ' Reads args as name, value pairs: ("a", 1, "b") adds a = 1 and drops the trailing "b",
        ' which has no value. Parameters use the empty namespace, and repeating a name makes
        ' AddParam throw.
        For i = 0 To args.GetLength(0) - 1
            If i Mod 2 = 0 And i + 1 < args.GetLength(0) Then
                xslArgList.AddParam(args(i).ToString, "", args(i + 1))
            End If
        Next


        Return xslArgList
    End Function

    Private Function InternalPerformTransform(ByVal xmlDoc As XmlDocument, ByVal xsltDoc As XslCompiledTransform, ByVal xslArgList As XsltArgumentList) As String

        Dim sResult As String
        Dim memoryStream As New MemoryStream
        Dim oStreamReader As Object

        xsltDoc.Transform(xmlDoc, xslArgList, memoryStream)
        memoryStream.Flush()
        ' The transform leaves the stream positioned at its end, so it is rewound before reading;
        ' without this ReadToEnd would return an empty string.
        memoryStream.Position = 0

        oStreamReader = New StreamReader(memoryStream)

        sResult = oStreamReader.ReadToEnd
        oStreamReader.Close()

        Return sResult
    End Function


End Module
