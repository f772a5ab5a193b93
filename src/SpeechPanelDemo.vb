''' <summary>
''' Demo form that loads the panel's choice tree, starts voice listening, and, whenever a leaf or
''' constant button is chosen, shows the chosen texts and then clears them and returns to the root
''' level.
''' </summary>
Public Class SpeechPanelDemo

    Private Sub SpeechPanelDemo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SpeechPanel1.DataFileName = Environment.CurrentDirectory & "\activities.xml"
        ' Must follow the DataFileName assignment, which builds the first level and creates the
        ' recognizer; before that, StartListening does nothing.
        SpeechPanel1.StartListening()
    End Sub

    Private Sub SpeechPanel1_ConstantButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpeechPanel1.ConstantButtonClicked
        ShowDataAndResetPanel()
    End Sub

    Private Sub SpeechPanel1_EndOfLogicTree() Handles SpeechPanel1.EndOfLogicTree
        ShowDataAndResetPanel()
    End Sub

    Private Sub ShowDataAndResetPanel()
        With SpeechPanel1
            MessageBox.Show(.GetTextResults())
            ' Clearing first makes the next path start with an empty comma-separated result.
            .ClearResults()
            .ReturnToRoot()
        End With
    End Sub
End Class
