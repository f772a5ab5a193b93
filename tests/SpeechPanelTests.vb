''' <summary>
''' Builds a SpeechPanel, drives it by clicks or spoken lines, and checks the buttons shown, their
''' bounds and the recorded texts and values. Each test starts from CreatePanel, finds buttons by
''' their text through Find and reads the row of shown texts through Texts. The speech test swaps
''' Console.In for a Microphone reader and pumps messages with PumpUntil, so that recognitions
''' posted back to the test thread can run.
''' </summary>
Public Class SpeechPanelTests

    ' Sets up the panel as SpeechPanelDemo does, on the shipped activities.xml.
    Private Shared Function CreatePanel() As SpeechPanel
        Dim panel As New SpeechPanel
        panel.ConstantButtonHeight = 50
        panel.ConstantButtons = New String() {"Save Data"}
        panel.FullWidthConstantButtons = True
        panel.Size = New Drawing.Size(268, 242)
        panel.DataFileName = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "activities.xml")
        Return panel
    End Function

    ''' <summary>
    ''' Joins the Text of every control in Controls order, for example
    ''' "Sport,Music,Reading,Cooking,Walking,Save Data", with the constant button last.
    ''' </summary>
    Private Shared Function Texts(ByVal panel As SpeechPanel) As String
        Return String.Join(",", panel.Controls.Cast(Of Control)().Select(Function(c) c.Text))
    End Function

    ''' <summary>
    ''' Single throws when no button or more than one button has the text, so each lookup also
    ''' checks that the text is unique.
    ''' </summary>
    Private Shared Function Find(ByVal panel As SpeechPanel, ByVal text As String) As Button
        Return panel.Controls.Cast(Of Button)().Single(Function(b) b.Text = text)
    End Function

    ''' <summary>
    ''' Recognitions are posted to the WindowsFormsSynchronizationContext and run only while
    ''' DoEvents pumps messages; after ten seconds the loop stops and the assertions that follow
    ''' report the failure.
    ''' </summary>
    Private Shared Sub PumpUntil(ByVal done As Func(Of Boolean))
        Dim timeout As Date = Date.Now.AddSeconds(10)
        Do Until done() OrElse Date.Now > timeout
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    <Fact>
    Public Sub SettingDataFileNameShowsTheFirstLevelAndAnEmptyNameNothing()
        Assert.Equal("Sport,Music,Reading,Cooking,Walking,Save Data", Texts(CreatePanel()))

        ' An empty file name leaves the panel with no controls, not even the constant button.
        Dim empty As New SpeechPanel
        empty.ConstantButtons = New String() {"Save Data"}
        empty.DataFileName = String.Empty
        Assert.Equal(0, empty.Controls.Count)
    End Sub

    <Fact>
    Public Sub ClickingAButtonWithChildrenShowsItsChildren()
        Dim panel As SpeechPanel = CreatePanel()
        Find(panel, "Sport").PerformClick()
        Assert.Equal("Tennis,Football,Swimming,Save Data", Texts(panel))
    End Sub

    <Fact>
    Public Sub ClickingALeafEndsTheTreeWithTheClickedTextsAndValues()
        Dim panel As SpeechPanel = CreatePanel()
        Dim ends As Integer = 0
        AddHandler panel.EndOfLogicTree, Sub() ends += 1
        Find(panel, "Sport").PerformClick()
        Find(panel, "Tennis").PerformClick()

        Assert.Equal(1, ends)
        Assert.Equal("Sport,Tennis", panel.GetTextResults())
        Assert.Equal("1,11", panel.GetValueResults())
        Assert.Equal("Tennis,Football,Swimming,Save Data", Texts(panel))
        panel.ClearResults()
        Assert.Equal("", panel.GetTextResults())
        Assert.Equal("", panel.GetValueResults())
        panel.ReturnToRoot()
        Assert.Equal("Sport,Music,Reading,Cooking,Walking,Save Data", Texts(panel))

        ' Values are handed on as written, numeric or not.
        Dim file As String = IO.Path.GetTempFileName()
        ' The value "07" keeps its leading zero, which shows that values are kept as strings
        ' rather than turned into numbers.
        IO.File.WriteAllText(file, "<Activities><Item Text=""Golf"" Value=""07""><Item Text=""Putting"" Value=""7a"" /></Item></Activities>")
        panel.DataFileName = file
        ' The file is deleted before any click, so the buttons must already be built when
        ' DataFileName is set.
        IO.File.Delete(file)
        Find(panel, "Golf").PerformClick()
        Find(panel, "Putting").PerformClick()
        Assert.Equal("07,7a", panel.GetValueResults())
    End Sub

    <Fact>
    Public Sub ClickingAConstantButtonRaisesItsEventAndRecordsNothing()
        Dim panel As SpeechPanel = CreatePanel()
        Dim clicked As Object = Nothing
        AddHandler panel.ConstantButtonClicked, Sub(sender, e) clicked = sender
        Find(panel, "Music").PerformClick()
        Find(panel, "Save Data").PerformClick()

        Assert.Same(Find(panel, "Save Data"), clicked)
        Assert.Equal("Music", panel.GetTextResults())
        Assert.Equal("2", panel.GetValueResults())
    End Sub

    <Fact>
    Public Sub ButtonsTileTheGridWithFullWidthConstantButtonsBelowOrInCells()
        Dim panel As SpeechPanel = CreatePanel()
        ' Five items sit in two columns of width 268 / 2 = 134 and three rows of height (242 - 50)
        ' / 3 = 64. Cooking is at index 3, so it sits in row 1, column 1, at (134, 64).
        Assert.Equal(New Drawing.Rectangle(134, 64, 134, 64), Find(panel, "Cooking").Bounds)
        Assert.Equal(New Drawing.Rectangle(0, 128, 134, 64), Find(panel, "Walking").Bounds)
        Assert.Equal(New Drawing.Rectangle(0, 192, 268, 50), Find(panel, "Save Data").Bounds)

        panel.FullWidthConstantButtons = False
        panel.Size = New Drawing.Size(300, 240)
        ' Here all six buttons share the 2 by 3 grid, with cells of 150 by 80. Walking is at index
        ' 4, at (0, 160), and Save Data fills the sixth cell.
        Assert.Equal(New Drawing.Rectangle(0, 160, 150, 80), Find(panel, "Walking").Bounds)
        Assert.Equal(New Drawing.Rectangle(150, 160, 150, 80), Find(panel, "Save Data").Bounds)
    End Sub

    <Fact>
    Public Sub SpokenButtonTextsClickThoseButtonsOnlyWhileListening()
        Dim notShown As New SpeechPanel
        notShown.StartListening()

        ' RecognizeAsync captures the current context, so this must be set before StartListening
        ' is called on the panel below.
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext)
        Dim microphone As New Microphone
        Console.SetIn(microphone)
        Dim panel As SpeechPanel = CreatePanel()
        panel.StartListening()
        ' Matching ignores case, and the phrase from the grammar is recorded. "Golf" is at neither
        ' level, so it is skipped.
        microphone.Say("sport", "Golf", "TENNIS")
        PumpUntil(Function() panel.GetTextResults() = "Sport,Tennis")
        Assert.Equal("Sport,Tennis", panel.GetTextResults())
        Assert.Equal("1,11", panel.GetValueResults())

        ' A second panel that still listens hears the next phrase; the stopped one must not.
        panel.StopListening()
        ' Back at the root, "Music" is shown again, so if this stopped panel still heard, it would
        ' record it.
        panel.ReturnToRoot()
        Dim listening As SpeechPanel = CreatePanel()
        listening.StartListening()
        microphone.Say("music")
        PumpUntil(Function() listening.GetTextResults() = "Music")
        Assert.Equal("Music", listening.GetTextResults())
        Assert.Equal("Sport,Tennis", panel.GetTextResults())
    End Sub

    ' Standard input for the speech stand-in: each line said is read once.
    Private Class Microphone
        Inherits IO.TextReader
        Private ReadOnly lines As New Collections.Concurrent.BlockingCollection(Of String)

        Public Sub Say(ByVal ParamArray phrases As String())
            For Each phrase As String In phrases
                lines.Add(phrase)
            Next
        End Sub

        Public Overrides Function ReadLine() As String
            ' Take blocks until a phrase is said, so the listening thread waits instead of reading
            ' Nothing and ending.
            Return lines.Take()
        End Function
    End Class
End Class
