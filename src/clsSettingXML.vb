Imports System.Xml
Imports System.Configuration

''' <summary>
''' Settings are held in one shared dictionary, so ini must run before _dcXMLValue is read,
''' otherwise _dcXML is Nothing.
''' </summary>
Public Class clsSettingXML


    Public Const C_XML_KEY_CONNECTION As String = "."

    ' Paarmeters for encrypt configuration in XML file
    Public Const PARAM_ENCRYPT = 0
    Public Const PARAM_DECRYPT = 1

    ' Save configs from XML 
    Private Shared _dcXML As Dictionary(Of String, String)

    ' Properties configuration info
    Public Shared ReadOnly Property _dcXMLValue(key As String) As String
        Get
            _dcXMLValue = ""
            ' A missing key returns an empty string instead of throwing, so a missing key and an
            ' empty value look the same.
            If _dcXML.Keys.Contains(key) Then
                _dcXMLValue = _dcXML(key)
            End If
            Return _dcXMLValue
        End Get
    End Property

    ' List string parameter for encrypt / Decrypt XML configuration 
    Private Shared _EncryptionConfigParam As List(Of String)

    Public Shared Sub ini()
        ' Each call replaces the whole dictionary, so keys from an earlier load are dropped.
        _dcXML = ReadXML(System.AppDomain.CurrentDomain.BaseDirectory & "Config\BCPConfig.xml")
    End Sub

    Public Shared Sub ini(configPath As String)
        _dcXML = ReadXML(configPath)
    End Sub

    ''' <summary>
    ''' READ XML config file into DICTIONARY(OF String,String)
    ''' </summary>
    ''' <param name="sFileName">Config XML file contents info</param>
    ''' <returns>Dictionary(Of String, String)</returns>
    ''' <remarks>Return a Dictionary list XML config info</remarks>
    Public Shared Function ReadXML(ByVal sFileName As String, Optional ByVal sReadNode As String = "", Optional ByVal sParentKey As String = "") As Dictionary(Of String, String)
        Dim oXML_Doc As New XmlDocument

        Dim oXML_Element As XmlElement
        Dim oXMLChildNodes As XmlNodeList

        ' XML item Node
        Dim oServerParamNode As XmlNodeList

        Dim return_List As Dictionary(Of String, String) = New Dictionary(Of String, String)

        ' A missing file or a document without a root gives an empty result, not an error.
        If System.IO.File.Exists(sFileName) Then
            ' Document = XML file 
            oXML_Doc.Load(sFileName)
        Else
            Return return_List
        End If

        ' Get all Node element
        oXML_Element = oXML_Doc.DocumentElement

        If oXML_Element Is Nothing Then
            Return return_List
        End If


        ' IF has define param node 
        If sReadNode <> "" Then
            oServerParamNode = oXML_Element.SelectNodes(sReadNode)

        Else
            oServerParamNode = oXML_Element.ChildNodes
        End If

        '========    GET ALL ITEM SETTING FROM XML 

        Dim cLst_XMLElement As New List(Of XmlElement)
        ' 1, GET ALL PARENT NODE is element 
        For Each oChild As Object In oServerParamNode
            ' Only elements are kept, so comments, whitespace and text nodes between sections are
            ' skipped.
            If (oChild.GetType.ToString().Equals("System.Xml.XmlElement")) Then
                cLst_XMLElement.Add(oChild)
            End If
        Next


        '' foreach parent node
        Dim oNode As XmlElement
        Dim sValue As String
        Dim sParentNode As String
        Dim sKey As String
        Dim sItemKey As String

        Dim oParentKey As XmlNode
        For Each oNode In cLst_XMLElement
            oXMLChildNodes = oNode.ChildNodes
            sParentNode = oNode.Name

            ' get parent parameter of parent node
            If sParentKey <> "" Then
                oParentKey = oNode.SelectSingleNode(sParentKey)

                If oParentKey IsNot Nothing Then
                    ' The matched node's Value replaces the element name as the key prefix: with
                    ' "@id" and <server id="A">, keys become "A.host" instead of "server.host".
                    sParentNode = oNode.SelectSingleNode(sParentKey).Value
                End If
            End If

            ' CAST all child element 
            Dim cLst_XMLElement2 As New List(Of XmlElement)

            For Each oChild As Object In oXMLChildNodes
                If (oChild.GetType.ToString().Equals("System.Xml.XmlElement")) Then
                    cLst_XMLElement2.Add(oChild)
                End If
            Next

            '' foreach parent node
            For Each oNode2 As XmlElement In cLst_XMLElement2


                sKey = oNode2.Name

                ' With sReadNode set, keys carry no prefix, so equal child names under two matched
                ' nodes collide.
                If sReadNode <> "" Then
                    ' NON KEY
                    sItemKey = sKey

                Else
                    ' Example: <db><user>x</user></db> gives key "db.user".
                    sItemKey = sParentNode & "." & sKey
                End If

                sValue = oNode2.InnerXml

                ' This runs before decoding and only matches a value that is exactly "%TAB%"; text
                ' merely containing it is left as is.
                convertTAG(sValue)

                ' InnerXml keeps entities encoded, so "a&amp;b" becomes "a&b" here.
                sValue = Net.WebUtility.HtmlDecode(sValue)

                ' Add throws on a duplicate key, so one repeated child name aborts the whole load.
                return_List.Add(sItemKey, sValue)
            Next
        Next

        Return return_List
    End Function

    Private Shared Sub convertTAG(ByRef sValue As String)
        Select Case sValue
            Case "%TAB%"
                sValue = vbTab
        End Select
    End Sub

    ''' <summary>
    ''' Each top-level element becomes one dictionary of child names to inner text, in file order;
    ''' nested markup is flattened to text.
    ''' </summary>
    Public Shared Function XML2LIST_DICTIONARY(ByVal sFileName As String) As List(Of Dictionary(Of String, String))
        ' key Root Node

        Dim oXML_Doc As New XmlDocument
        Dim oXML_Element As XmlElement
        Dim oXMLChildNodes As XmlNodeList = Nothing

        Dim return_DIC As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim return_LIST_DIC As New List(Of Dictionary(Of String, String))
        Dim sKey As String
        Dim sValue As String
        Dim sParentNode As String

        If System.IO.File.Exists(sFileName) Then
            ' Document = XML file 
            oXML_Doc.Load(sFileName)
        Else
            Return return_LIST_DIC
        End If

        oXML_Element = oXML_Doc.DocumentElement

        If oXML_Element Is Nothing Then
            Return return_LIST_DIC
        End If

        ' GET ALL Child node of PARENT NODE
        oXMLChildNodes = oXML_Element.ChildNodes
        ' END GET ALL Child node of PARENT NODE

        ' GET ALL AND REAL ETEMENT 

        Dim cLst_XMLElement As New List(Of XmlElement)
        ' 1, GET ALL PARENT NODE is element 
        For Each oChild As Object In oXMLChildNodes
            If (oChild.GetType.ToString().Equals("System.Xml.XmlElement")) Then
                cLst_XMLElement.Add(oChild)
            End If
        Next

        ' foreach parent node
        Dim oNode As XmlElement
        For Each oNode In cLst_XMLElement
            oXMLChildNodes = oNode.ChildNodes
            '' Save key parent nodce : default is parent node
            sParentNode = oNode.Name

            ' Create dictionary contains info of 1 server config 
            return_DIC = New Dictionary(Of String, String)

            ' CAST all child element 
            Dim cLst_XMLElement2 As New List(Of XmlElement)

            For Each oChild As Object In oXMLChildNodes
                If (oChild.GetType.ToString().Equals("System.Xml.XmlElement")) Then
                    cLst_XMLElement2.Add(oChild)
                End If
            Next

            ' foreach parent node
            For Each oNode2 As XmlElement In cLst_XMLElement2
                sKey = oNode2.Name
                sValue = oNode2.InnerText

                ' Two children with the same name in one entry make Add throw.
                return_DIC.Add(oNode2.Name, sValue)
            Next

            ' ADD each server info to RETURN VALUE
            return_LIST_DIC.Add(New Dictionary(Of String, String)(return_DIC))

        Next


        Return return_LIST_DIC

        ' END GET ALL AND REAL ETEMENT 


    End Function


    ''' <summary>
    ''' Reverses convertTAG: only a value that is exactly one tab becomes "%TAB%".
    ''' </summary>
    Private Shared Sub convertKeyCode(ByRef sValue As String)
        Select Case sValue
            Case vbTab
                sValue = "%TAB%"
        End Select
    End Sub

End Class
