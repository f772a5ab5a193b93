''' <summary>
''' One node of the tree of choices. The items it holds are its children.
''' </summary>
Public Class SpeechItem
    Inherits List(Of SpeechItem)

    Private _text As String
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
        End Set
    End Property

    Private _value As String
    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the texts of the children, in a new list each call.
    ''' </summary>
    Public Function GetTextItems() As List(Of String)
        Return Me.ConvertAll(Function(item) item.Text)
    End Function
End Class
