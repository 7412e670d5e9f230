' Reads the repair tool's settings from config.xml in the application folder. Each function loads
' the file with XmlResolver cleared, so no external resources are fetched, and returns the text of
' one element under /Repair/Settings. Because of On Error Resume Next, a missing or malformed file
' leaves an empty document, so the function returns "", which callers treat as a configuration
' failure.
Imports System.Xml
Module Module1
    Const UserSettingFileName As String = "config.xml"

    Function GetAddinName() As String
        On Error Resume Next
        Dim doc As New XmlDocument()
        doc.XmlResolver = Nothing
        Dim appDir As String = AppDomain.CurrentDomain.BaseDirectory
        Dim configFilePath = IO.Path.Combine(appDir, UserSettingFileName)
        doc.Load(configFilePath)
        Dim node As XmlNode = doc.SelectSingleNode("/Repair/Settings/AddinName")
        If Not node Is Nothing Then
            Return node.InnerText
        End If

        doc = Nothing
        Return ""
    End Function

    Function GetRepairExeName() As String
        On Error Resume Next
        Dim doc As New XmlDocument()
        doc.XmlResolver = Nothing
        Dim appDir As String = AppDomain.CurrentDomain.BaseDirectory
        Dim configFilePath = IO.Path.Combine(appDir, UserSettingFileName)
        doc.Load(configFilePath)
        Dim node As XmlNode = doc.SelectSingleNode("/Repair/Settings/RepairExeName")
        If Not node Is Nothing Then
            Return node.InnerText
        End If

        doc = Nothing
        Return ""
    End Function

End Module
