' Looks up help text for a named parameter in the XML file Help\<ProductName>.xml under the
' application directory. ProductName must be set before HasHelp or GetHelpContext is used, since
' both build the path from it. LoadXMlHelptxt only checks that a file for the name it is given
' parses. GetHelpContext reloads the file on every call and falls back to a not-available message
' read from resources.
Imports ZalviRio

Public Class XmlHelpTxt
    Private m_HasHelp As Boolean
    Private m_NotAvilable As String
    Private m_ProductName As String = ""
    ''' <summary>
    ''' Checks for the file on each call rather than reading m_HasHelp, so it follows later changes
    ''' to ProductName or to the disk.
    ''' </summary>
    Public ReadOnly Property HasHelp() As Boolean
        Get
            Try
                If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Help\" & ProductName & ".xml") Then
                    Return True
                End If
                Return False
            Catch ex As Exception
                DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
                Return False
            End Try
        End Get
    End Property
    Public Property ProductName() As String
        Get
            Return m_ProductName
        End Get
        Set(ByVal Value As String)
            m_ProductName = Value
        End Set
    End Property
    Public Sub New()
        ' The fallback help text comes from the HelpNone resource bytes decoded with the system
        ' default code page.
        m_NotAvilable = System.Text.Encoding.Default.GetString(My.Resources.HelpNone)
    End Sub
    ''' <summary>
    ''' Returns True whenever the Help directory exists, even if the product file is missing; a file
    ''' that fails to parse is logged and gives False. The ProductName argument hides the property
    ''' of the same name, so the property is not changed.
    ''' </summary>
    Public Function LoadXMlHelptxt(ByVal ProductName As String) As Boolean
        Try
            If System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\Help") Then
                If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Help\" & ProductName & ".xml") Then
                    Dim xmlDoc As Xml.XmlDocument = New Xml.XmlDocument
                    xmlDoc.Load(My.Application.Info.DirectoryPath & "\Help\" & ProductName & ".xml")

                    m_HasHelp = True
                End If
                Return True
            End If
            Return False
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return False
        End Try
    End Function
    Public Function GetHelpContext(ByVal ParameterName As String, ByRef HelpString As String) As Boolean
        Try
            ' Set before any check so every False result leaves the caller with the not-available
            ' text.
            HelpString = m_NotAvilable
            If HasHelp Then
                If System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\Help") Then
                    If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Help\" & ProductName & ".xml") Then
                        Dim xmlDoc As Xml.XmlDocument = New Xml.XmlDocument
                        xmlDoc.Load(My.Application.Info.DirectoryPath & "\Help\" & ProductName & ".xml")

                        Dim tmpSingleNode As Xml.XmlNode
                        tmpSingleNode = xmlDoc.SelectSingleNode("/HelpContents/HelpNodes")
                        If Not (tmpSingleNode Is Nothing) Then
                            For Each ChildNode As Xml.XmlNode In tmpSingleNode.ChildNodes
                                ' Each entry must have exactly three child nodes, with the name
                                ' first and the help text second; XML comment nodes count too. The
                                ' first entry of any other shape ends the search with False, even
                                ' if a later entry matches.
                                If ChildNode.ChildNodes.Count = 3 Then
                                    If ChildNode.ChildNodes(0).InnerText = ParameterName Then
                                        HelpString = ChildNode.ChildNodes(1).InnerText
                                        Return True
                                    End If
                                Else
                                    Return False
                                End If
                            Next

                            Return False
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return False
        End Try
    End Function

End Class
