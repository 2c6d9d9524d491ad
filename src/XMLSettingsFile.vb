Imports System.Xml

''' <summary>
''' A profile: one XML file with one element per setting under a single root element.
''' </summary>
Public Class XMLSettingsFile

    Private settingsDocument As XmlDocument
    Private loadedXMLFile As String = String.Empty

    ''' <summary>
    ''' While True, setValue stores nothing, so the form can fill its controls from the profile
    ''' without their change handlers writing back values that were not read yet.
    ''' </summary>
    Public [ReadOnly] As Boolean = True

    ''' <summary>
    ''' True after a change; False after loading, Save and SaveAs.
    ''' </summary>
    Public Dirty As Boolean = False

    Public Sub New()
        settingsDocument = newSettingsDocument()
    End Sub

    ''' <summary>
    ''' Loads the file. A missing file gives an empty profile that keeps the path, so Save writes
    ''' there later; a file that is there but can't be loaded gives one with no path, so Save leaves
    ''' it alone.
    ''' </summary>
    Public Sub New(ByVal xmlFile As String)
        CurrentlyLoadedXMLFile = xmlFile
    End Sub

    Public Property CurrentlyLoadedXMLFile() As String
        Get
            Return loadedXMLFile
        End Get
        Set(ByVal value As String)
            loadedXMLFile = value
            settingsDocument = New XmlDocument
            Try
                settingsDocument.Load(value)
            Catch ex As Exception
                settingsDocument = newSettingsDocument()
                If IO.File.Exists(value) Then loadedXMLFile = String.Empty
            End Try
            Dirty = False
        End Set
    End Property

    ''' <summary>
    ''' Stores a String, Boolean or Long as its text, for example "True" or "False" for a Boolean.
    ''' </summary>
    Public Sub setValue(ByVal key As String, ByVal value As Object)
        If [ReadOnly] Then Exit Sub

        Dim valueText As String = CStr(value)
        Dim settingElement As XmlElement = settingsDocument.DocumentElement.Item(key)
        If settingElement Is Nothing Then
            settingElement = settingsDocument.CreateElement(key)
            settingsDocument.DocumentElement.AppendChild(settingElement)
        ElseIf settingElement.InnerText = valueText Then
            Exit Sub
        End If

        settingElement.InnerText = valueText
        Dirty = True
    End Sub

    ''' <summary>
    ''' Returns the stored text, or String.Empty when the key is absent.
    ''' </summary>
    Public Function getValueSTRING(ByVal key As String) As String
        Dim settingElement As XmlElement = settingsDocument.DocumentElement.Item(key)
        If settingElement Is Nothing Then Return String.Empty
        Return settingElement.InnerText
    End Function

    ''' <summary>
    ''' Writes to CurrentlyLoadedXMLFile; a new profile with no file yet has nothing to write to.
    ''' </summary>
    Public Sub Save()
        If loadedXMLFile = String.Empty Then Exit Sub
        settingsDocument.Save(loadedXMLFile)
        Dirty = False
    End Sub

    ''' <summary>
    ''' Writes to xmlFile and makes it the current file, without reloading.
    ''' </summary>
    Public Sub SaveAs(ByVal xmlFile As String)
        loadedXMLFile = xmlFile
        Save()
    End Sub

    Private Function newSettingsDocument() As XmlDocument
        Dim newDocument As New XmlDocument
        newDocument.AppendChild(newDocument.CreateXmlDeclaration("1.0", "utf-8", Nothing))
        newDocument.AppendChild(newDocument.CreateElement("Settings"))
        Return newDocument
    End Function

End Class
