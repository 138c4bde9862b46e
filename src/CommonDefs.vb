' Holds shared image paths for the phone and presence states and small helpers, chiefly a reader
' that pulls one attribute value out of an XML configuration file given the element and attribute
' names.
Imports System.Xml


Public Module CommonDefs
    ' Images
    Public Const ON_HOOK_IMG As String = "images/OnHook.gif"
    Public Const PRESENCE_SET_IMG As String = "images/PresenceSet.gif"
    Public Const PRESENCE_ALT_NO_IMG As String = "images/PresenceAlternateNo.gif"
    Public Const PRESENCE_DND_IMG As String = "images/PresenceDND.gif"
    Public Const PRESENCE_DND_ALT_NO_IMG As String = "images/PresenceDNDAlternateNo.gif"

    Public Function ToLower(ByVal str As String) As String
        ' Return strings to lower case
        Return (str.ToLower())
    End Function


    ''' <summary>
    ''' Loads the file at sConfigFilePath, takes the first element named sSection anywhere in the
    ''' document and returns the inner XML of its sAttribute attribute. It returns Nothing when the
    ''' element or attribute is absent and also when loading or parsing throws, so callers cannot
    ''' tell a missing value from an unreadable file.
    ''' </summary>
    Public Function GetConfigurationSectionAttribute(ByVal sSection As String, ByVal sAttribute As String, ByVal sConfigFilePath As String) As String

        Dim xmlConfigFile As XmlDocument
        Dim xmlSectionNodeList As XmlNodeList
        Dim xmlSectionNode As XmlNode
        Dim xmlSectionAttribute As XmlAttribute

        Try

            xmlConfigFile = New XmlDocument()
            ' With no resolver, Load does not fetch external resources such as DTDs that the file
            ' refers to.
            xmlConfigFile.XmlResolver = Nothing

            xmlConfigFile.Load(sConfigFilePath)

            xmlSectionNodeList = xmlConfigFile.GetElementsByTagName(sSection)

            If xmlSectionNodeList.Count = 0 Then
                Return Nothing
            Else
                xmlSectionNode = xmlSectionNodeList.Item(0)

                xmlSectionAttribute = CType(xmlSectionNode.Attributes.GetNamedItem(sAttribute), XmlAttribute)

                If xmlSectionAttribute Is Nothing Then
                    Return Nothing
                Else
                    Return xmlSectionAttribute.InnerXml
                End If
            End If

        Catch ex As Exception

            Return Nothing

        Finally
            xmlConfigFile = Nothing

        End Try

    End Function
End Module
