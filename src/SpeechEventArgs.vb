''' <summary>
''' Carries the phrase that the Recognizer heard.
''' </summary>
Public Class SpeechEventArgs
    Inherits EventArgs

    Private _result As String
    Public Sub New(ByVal result As String)
        _result = result
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Return _result
        End Get
    End Property
End Class
