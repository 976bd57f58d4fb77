' Reads an XML file into a flat dictionary that maps element names to their inner text.
' ReadXML(sFileName, …) walks the root's children, or the nodes matched by an XPath, and adds one
' entry for each child element. Keys are "parent.child" when no node path is given, and the child
' name alone when one is.
Imports Ionic.Zip
Imports System
Imports System.Xml

''' <summary>
''' XML-INIファイル操作
''' </summary>
''' <remarks>
''' 『FORM ID入力』画面用
''' </remarks>
Public Class clsIniCommon

    Private iniXML As Dictionary(Of String, String)

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' XMLファイル読込    used for read system.ini
    ''' </summary>
    ''' <returns>True:成功　False:失敗</returns>
    ''' <remarks></remarks>
    Protected Function ReadXML() As Boolean
        ' This overload only ever returns True.
        Dim bFlg As Boolean = False
        Dim errMsg As String = ""

        bFlg = True

        Return bFlg
    End Function

    Public Function ReadXML(sFileName As String, Optional sReadNode As String = "", Optional sParentKey As String = "") As Dictionary(Of String, String)
        Dim xmlDoc As New XmlDocument
        Dim xmlNd As XmlElement
        Dim xmlNds As XmlNodeList
        Dim xmlNd2 As XmlNodeList
        Dim xmlNode As XmlNode
        Dim dcAll As New Dictionary(Of String, String)
        Dim sKey As String, sParam As String, sData As String, sValue As String

        ' A missing file or a missing root element returns an empty dictionary; a malformed file
        ' makes XmlDocument.Load throw.
        If IO.File.Exists(sFileName) Then
            xmlDoc.Load(sFileName)
        Else
            Return dcAll
        End If
        'ルートエレメント取得
        xmlNd = xmlDoc.DocumentElement

        If xmlNd Is Nothing Then
            Return dcAll
        End If

        If sReadNode <> "" Then
            xmlNds = xmlNd.SelectNodes(sReadNode)
        Else
            xmlNds = xmlNd.ChildNodes
        End If

        ' Each node is cast to XmlElement, so a text or comment node at this level throws
        ' InvalidCastException.
        For Each xmlEl As XmlElement In xmlNds
            xmlNd2 = xmlEl.ChildNodes

            sKey = xmlEl.Name
            If sParentKey <> "" Then
                xmlNode = xmlEl.SelectSingleNode(sParentKey)
                If xmlNode IsNot Nothing Then
                    ' This takes the Value of the node selected by sParentKey, which is attribute
                    ' text for a selector such as "@id". The key is only used when sReadNode is
                    ' empty.
                    sKey = xmlEl.SelectSingleNode(sParentKey).Value
                End If
            End If

            For Each stu As System.Xml.XmlElement In xmlNd2
                sParam = stu.Name
                If sReadNode <> "" Then
                    sData = sParam
                Else
                    sData = sKey & "." & sParam
                End If

                sValue = stu.InnerText
                ' Dictionary.Add throws when two entries produce the same key, for example sibling
                ' children with the same name.
                dcAll.Add(sData, sValue)
            Next
        Next


        Return dcAll
    End Function

End Class
