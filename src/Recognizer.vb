''' <summary>
''' Listens on the default audio device for the phrases of the buttons now shown, and raises
''' SpeechRecognized with the phrase heard, on the thread that started listening.
''' </summary>
Public Class Recognizer
    Private WithEvents engine As New SpeechRecognitionEngine
    Public Event SpeechRecognized(ByVal sender As Object, ByVal e As SpeechEventArgs)

    Public Sub New(ByVal items As List(Of String))
        engine.SetInputToDefaultAudioDevice()
        LoadGrammar(items)
    End Sub

    ''' <summary>
    ''' Replaces the phrases listened for.
    ''' </summary>
    Public Sub LoadGrammar(ByVal items As List(Of String))
        engine.UnloadAllGrammars()
        engine.LoadGrammar(New Grammar(New GrammarBuilder(New Choices(items.ToArray()))))
    End Sub

    Public Sub StartListening()
        engine.RecognizeAsync(RecognizeMode.Multiple)
    End Sub

    Public Sub StopListening()
        engine.RecognizeAsyncCancel()
    End Sub

    Private Sub engine_SpeechRecognized(ByVal sender As Object, ByVal e As SpeechRecognizedEventArgs) Handles engine.SpeechRecognized
        RaiseEvent SpeechRecognized(Me, New SpeechEventArgs(e.Result.Text))
    End Sub
End Class
