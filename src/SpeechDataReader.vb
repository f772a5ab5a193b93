''' <summary>
''' Reads the tree of choices from an XML file: each Item element has a Text and a Value
''' attribute, and its child Item elements are its children.
''' </summary>
Public Class SpeechDataReader

    ''' <summary>
    ''' Returns the root item, read from the document element. The root is not shown; its
    ''' children are the first level of buttons.
    ''' </summary>
    Public Shared Function ReadData(ByVal fileName As String) As SpeechItem
        Dim document As New System.Xml.XmlDocument
        Using reader As New IO.StreamReader(fileName)
            document.Load(reader)
        End Using
        Return ReadItem(document.DocumentElement)
    End Function

    Private Shared Function ReadItem(ByVal element As System.Xml.XmlElement) As SpeechItem
        Dim item As New SpeechItem
        item.Text = element.GetAttribute("Text")
        item.Value = element.GetAttribute("Value")
        For Each child As System.Xml.XmlElement In element.SelectNodes("Item")
            item.Add(ReadItem(child))
        Next
        Return item
    End Function
End Class
