' A stand-in for Windows speech recognition (System.Speech.Recognition), which Mono does not have.
' Lines read from standard input stand in for the microphone: a line is recognized when it matches
' a phrase of a loaded grammar, ignoring case, and the result carries that phrase.
Namespace System.Speech.Recognition

    Public Enum RecognizeMode
        Multiple = 1
    End Enum

    Public Class Choices
        Friend ReadOnly Phrases As String()
        Public Sub New(ByVal ParamArray alternateChoices As String())
            Phrases = alternateChoices
        End Sub
    End Class

    Public Class GrammarBuilder
        Friend ReadOnly Phrases As String()
        Public Sub New(ByVal alternateChoices As Choices)
            Phrases = alternateChoices.Phrases
        End Sub
    End Class

    Public Class Grammar
        Friend ReadOnly Phrases As String()
        Public Sub New(ByVal builder As GrammarBuilder)
            Phrases = builder.Phrases
        End Sub
    End Class

    Public Class RecognitionResult
        Private ReadOnly _text As String
        Friend Sub New(ByVal text As String)
            _text = text
        End Sub

        Public ReadOnly Property Text() As String
            Get
                Return _text
            End Get
        End Property
    End Class

    Public Class SpeechRecognizedEventArgs
        Inherits EventArgs
        Private ReadOnly _result As RecognitionResult
        Friend Sub New(ByVal result As RecognitionResult)
            _result = result
        End Sub

        Public ReadOnly Property Result() As RecognitionResult
            Get
                Return _result
            End Get
        End Property
    End Class

    Public Class SpeechRecognitionEngine
        ' Every engine that is recognizing hears each line; one thread reads standard input for all.
        Private Shared ReadOnly recognizing As New List(Of SpeechRecognitionEngine)
        Private Shared microphone As Threading.Thread
        Private ReadOnly grammars As New List(Of Grammar)
        Private context As Threading.SynchronizationContext

        Public Event SpeechRecognized As EventHandler(Of SpeechRecognizedEventArgs)

        ''' <summary>
        ''' Standard input is the default audio device of this stand-in.
        ''' </summary>
        Public Sub SetInputToDefaultAudioDevice()
        End Sub

        Public Sub LoadGrammar(ByVal grammar As Grammar)
            grammars.Add(grammar)
        End Sub

        Public Sub UnloadAllGrammars()
            grammars.Clear()
        End Sub

        ''' <summary>
        ''' Starts recognizing until RecognizeAsyncCancel. Events go through the
        ''' SynchronizationContext of the thread that calls this.
        ''' </summary>
        Public Sub RecognizeAsync(ByVal mode As RecognizeMode)
            context = If(Threading.SynchronizationContext.Current, New Threading.SynchronizationContext)
            SyncLock recognizing
                recognizing.Add(Me)
                If microphone Is Nothing Then
                    microphone = New Threading.Thread(AddressOf Listen)
                    microphone.IsBackground = True
                    microphone.Start()
                End If
            End SyncLock
        End Sub

        Public Sub RecognizeAsyncCancel()
            SyncLock recognizing
                recognizing.Remove(Me)
            End SyncLock
        End Sub

        Private Shared Sub Listen()
            Dim line As String = Console.In.ReadLine()
            Do While line IsNot Nothing
                SyncLock recognizing
                    For Each engine As SpeechRecognitionEngine In recognizing
                        engine.context.Post(AddressOf engine.Hear, line)
                    Next
                End SyncLock
                line = Console.In.ReadLine()
            Loop
            SyncLock recognizing
                microphone = Nothing
            End SyncLock
        End Sub

        ' Runs on the thread that started recognition, so the grammars are those loaded when the
        ' line is heard.
        Private Sub Hear(ByVal line As Object)
            SyncLock recognizing
                If Not recognizing.Contains(Me) Then Return
            End SyncLock
            For Each grammar As Grammar In grammars
                For Each phrase As String In grammar.Phrases
                    If String.Equals(phrase, CStr(line), StringComparison.OrdinalIgnoreCase) Then
                        RaiseEvent SpeechRecognized(Me, New SpeechRecognizedEventArgs(New RecognitionResult(phrase)))
                        Return
                    End If
                Next
            Next
        End Sub
    End Class

End Namespace
