''' <summary>
''' A button for one SpeechItem, or for a constant button when SpeechItem is Nothing.
''' </summary>
Public Class SpeechButton
    Inherits Button

    Private _speechItem As SpeechItem
    Public Property SpeechItem() As SpeechItem
        Get
            Return _speechItem
        End Get
        Set(ByVal value As SpeechItem)
            _speechItem = value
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
End Class
