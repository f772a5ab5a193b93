Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Text
Imports System.Speech.Recognition
Imports System.Windows.Forms


Public Partial Class SpeechPanel
    Inherits System.Windows.Forms.UserControl

#Region "Constructor"

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region

#Region "Fields"
    ''' <summary>
    ''' WithEvents connects SpeechRecognized to recognizer_SpeechRecognized. The recognizer is only
    ''' created in LoadGrammar, so it stays Nothing until a level with children has been shown.
    ''' </summary>
    Private WithEvents recognizer As Recognizer
    ''' <summary>
    ''' Keys are lower-cased button texts for both item and constant buttons. It is cleared along
    ''' with the controls, so it only holds the buttons now on screen.
    ''' </summary>
    Private buttonMap As New Dictionary(Of String, SpeechButton)
    Public Event ConstantButtonClicked(ByVal sender As Object, ByVal e As EventArgs)
    Public Event EndOfLogicTree As EndOfLogicTreeEventHandler
    Const CONSTANT_BUTTON_NAME As String = "ConstantButton"


    ' Use seperate lists to store the result. 
    ' Maintains their association through index.
    Private valueResult As New List(Of String)
    ''' <summary>
    ''' Both lists are appended in the same click, so index i in each list belongs to the same
    ''' button.
    ''' </summary>
    Private textResult As New List(Of String)

#End Region

#Region "Properties"
    Private _rootSpeechItem As SpeechItem
    Private Property RootSpeechItem() As SpeechItem
        Get
            Return _rootSpeechItem
        End Get
        Set(ByVal value As SpeechItem)
            _rootSpeechItem = value

            ' Set the current item to the root.
            ' It will reset the control back to the root set of buttons.
            If value IsNot Nothing Then
                ' A Nothing root leaves the current item and its buttons as they are.
                Me.CurrentSpeechItem = value
            End If
        End Set
    End Property

    ' Note: Setting this cause the controls to recreate.
    Private _currentSpeechItem As SpeechItem
    Private Property CurrentSpeechItem() As SpeechItem
        Get
            Return _currentSpeechItem
        End Get
        Set(ByVal value As SpeechItem)
            _currentSpeechItem = value
            'recreate the controls
            If (value Is Nothing) OrElse (value.Count = 0) Then
                Me.ClearControls()
            Else
                CreateControls()
            End If
        End Set
    End Property

    Private _dataFileName As String
    Public Property DataFileName() As String
        Get
            Return _dataFileName
        End Get
        Set(ByVal value As String)
            _dataFileName = value
            ' Setting the file name reads the tree at once and returns the panel to its root.
            SpeechPanel_Load(Nothing, Nothing)
        End Set
    End Property

    Private _constantButtons As String()
    Public Property ConstantButtons() As String()
        Get
            Return _constantButtons
        End Get
        Set(ByVal value As String())
            _constantButtons = value
            ' This rebuilds at once. With no current item it only clears the panel.
            Me.CreateControls()
        End Set
    End Property

    Private _fullWidthConstantButtons As Boolean
    Public Property FullWidthConstantButtons() As Boolean
        Get
            Return _fullWidthConstantButtons
        End Get
        Set(ByVal value As Boolean)
            _fullWidthConstantButtons = value
        End Set
    End Property

    Private _constantButtonHeight As Integer = 50
    Public Property ConstantButtonHeight() As Integer
        Get
            Return _constantButtonHeight
        End Get
        Set(ByVal value As Integer)
            _constantButtonHeight = value
        End Set
    End Property
#End Region

#Region "Load"
    Private Sub SpeechPanel_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' In VB, Nothing compares equal to String.Empty, so neither a Nothing nor an empty name
        ' loads anything.
        If Me.DataFileName <> String.Empty Then
            RootSpeechItem = SpeechDataReader.ReadData(Me.DataFileName)
        End If
    End Sub
#End Region

#Region "Resize"
    Private Sub SpeechPanel_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        'resize the buttons to fit into the new space
        Me.ResizeButtons()
    End Sub
#End Region

#Region "Event Handler"
    Private Sub ClickHandler(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf (sender) Is SpeechButton Then
            Dim btn As SpeechButton = CType(sender, SpeechButton)

            ' Save last result value.
            valueResult.Add(btn.Value)
            textResult.Add(btn.Text)

            ' "if (SpeechItem.Count == 0)" 
            ' means this control is a leaf - trigger EndOfLogicTree event.
            ' Otherwise filter on subtree of leaf.
            If btn.SpeechItem.Count = 0 Then
                ' Raise EndOfLogicTree event to the consuming client.
                RaiseEvent EndOfLogicTree()
            Else
                ' Only a button with children drills down. A leaf keeps the same buttons shown
                ' until the client calls ReturnToRoot.
                Me.CurrentSpeechItem = btn.SpeechItem
            End If
        End If
    End Sub

    Private Sub ConstantButtonClickHandler(ByVal sender As Object, ByVal e As EventArgs)
        'bubble up this event, for the client to handle
        RaiseEvent ConstantButtonClicked(sender, e)

    End Sub

    Private Sub recognizer_SpeechRecognized(ByVal sender As Object, ByVal e As SpeechEventArgs) Handles recognizer.SpeechRecognized
        ' Keys were stored lower-cased, so the recognized text is lowered the same way. A phrase
        ' with no matching button is ignored.
        If buttonMap.ContainsKey(e.Result.ToLower()) Then
            ' PerformClick goes through the same handlers as a mouse click, so spoken and clicked
            ' choices record the same results.
            buttonMap(e.Result.ToLower()).PerformClick()
        End If
    End Sub
#End Region

#Region "Create Controls"
    Private Sub CreateControls()
        'clear the panel
        Me.ClearControls()
        If Not Me.CurrentSpeechItem Is Nothing Then
            'create Speech Buttons
            Me.CreateSpeechButtons()
            'create constant buttons
            Me.CreateConstantButtons()
            'resize buttons to fit in the panel
            Me.ResizeButtons()

            'Grammar Interaction
            LoadGrammar()
        End If
    End Sub

    Private Sub ClearControls()
        Dim removed(Me.Controls.Count - 1) As Control
        Me.Controls.CopyTo(removed, 0)
        Me.Controls.Clear()
        buttonMap.Clear()
        For Each ctrl As Control In removed
            ctrl.Dispose()
        Next
    End Sub

    Private Sub CreateSpeechButtons()
        For Each item As SpeechItem In Me.CurrentSpeechItem
            Dim btn As SpeechButton = CreateSpeechButton(item.Text, item.Value, item)
            AddHandler btn.Click, AddressOf Me.ClickHandler

            Me.Controls.Add(btn)
        Next
    End Sub

    Private Sub CreateConstantButtons()
        If Not (ConstantButtons Is Nothing) Then
            'create the constant buttons
            For Each constantButton As String In ConstantButtons
                Dim btn As SpeechButton = CreateSpeechButton(constantButton, Nothing, Nothing)
                ' ResizeButtons uses this prefix to tell constant buttons from item buttons. For
                ' example, "Save Data" becomes "ConstantButton_SaveData".
                btn.Name = String.Format("{0}_{1}", CONSTANT_BUTTON_NAME, constantButton.Replace(" ", String.Empty))
                AddHandler btn.Click, AddressOf Me.ConstantButtonClickHandler

                Me.Controls.Add(btn)
            Next
        End If
    End Sub

    Private Function CreateSpeechButton(ByVal text As String, ByVal value As String, ByVal si As SpeechItem) As SpeechButton
        Dim btn As New SpeechButton
        With btn
            .SpeechItem = si
            .Text = text
            .Value = value
        End With
        ' Dictionary.Add throws ArgumentException if two buttons on one level, constant buttons
        ' included, share a text ignoring case.
        buttonMap.Add(btn.Text.ToLower(), btn)
        Return btn
    End Function

    Private Sub CalculateButtonSizes(ByRef buttonWidth As Integer, ByRef buttonHeight As Integer, ByRef rowCount As Integer, ByRef columnCount As Integer)
        If Not CurrentSpeechItem Is Nothing Then
            Dim numButtons As Integer = CurrentSpeechItem.Count
            ' Full-width constant buttons sit in their own rows below the grid, so they take no
            ' grid cell.
            If Not (ConstantButtons Is Nothing OrElse ConstantButtons.Length = 0 OrElse FullWidthConstantButtons) Then
                numButtons = numButtons + ConstantButtons.Length
            End If

            ' This finds the smallest count where a count x count or count x (count + 1) grid
            ' holds every button. For example, 5 buttons gives 2 columns and 3 rows.
            Dim count As Integer = 1
            ' The search ends after count 10, so the largest grid tried is 10 columns by 11 rows,
            ' or 110 buttons.
            Do
                If (count ^ 2 >= numButtons) Then
                    'a perfect square can tile the panel nicely
                    columnCount = count
                    rowCount = count
                    Exit Do
                ElseIf (count * (count + 1) >= numButtons) Then
                    'look for other numbers of rows, columns that fit in this pattern
                    '  count columns and (count + 1) rows
                    columnCount = count
                    rowCount = count + 1
                    Exit Do
                Else
                    'check with another count
                    count = count + 1
                End If
            Loop Until count > 10

            'calculate the width and height for the buttons
            buttonHeight = CInt(Math.Floor((Me.Height - GetConstantButtonHeights()) / rowCount))
            ' For example, a 268 x 242 panel with one full-width 50-pixel constant button and a 2
            ' x 3 grid gives buttons 134 wide and (242 - 50) / 3 = 64 high.
            buttonWidth = CInt(Math.Floor(Me.Width / columnCount))
        End If
    End Sub

    Private Sub ResizeButtons()
        'resize buttons to fit in the panel
        If Not Me.Controls.Count = 0 Then
            'get the size to fit the buttons in the panel
            Dim buttonHeight As Integer
            Dim buttonWidth As Integer
            Dim rowCount As Integer
            Dim columnCount As Integer
            Me.CalculateButtonSizes(buttonWidth, buttonHeight, rowCount, columnCount)
            Dim x As Integer = 0
            Dim yOffset As Integer = 0
            ' This typed loop relies on every control on the panel being a SpeechButton.
            For Each ctrl As SpeechButton In Me.Controls
                If ctrl.Name.StartsWith(CONSTANT_BUTTON_NAME) AndAlso _
                   FullWidthConstantButtons Then
                    With ctrl
                        'special handling for Support buttons
                        .Width = Me.Width
                        .Height = ConstantButtonHeight
                        .Top = yOffset
                        .Left = 0
                    End With
                Else
                    With ctrl
                        .Width = buttonWidth
                        .Height = buttonHeight
                        ' Buttons fill row by row, so index x goes to row x \ columnCount and
                        ' column x Mod columnCount.
                        .Top = buttonHeight * CInt(Math.Floor(x / columnCount))
                        .Left = buttonWidth * (x Mod columnCount)
                    End With
                    x = x + 1
                End If
                ' This tracks the bottom of the last placed control, so each full-width constant
                ' button stacks under the grid or under the previous constant button.
                yOffset = ctrl.Height + ctrl.Top
            Next
        End If
    End Sub

    Private Function GetConstantButtonHeights() As Integer
        'we don't reduce the total panel size, unless the Constant
        'buttons are full width
        If (ConstantButtons Is Nothing OrElse Not FullWidthConstantButtons) Then
            ' Constant buttons that are not full width take grid cells instead, so the grid keeps
            ' the whole height.
            Return 0
        End If

        'else, return the total height of the Constant Buttons
        Return ConstantButtons.Length * ConstantButtonHeight
    End Function
#End Region

#Region "Grammar Interaction"
    ''' <summary>
    ''' This replaces the phrases with those of the buttons now shown.
    ''' </summary>
    Private Sub LoadGrammar()

        'compile grammar for CurrentSpeechItem Children
        Dim items As List(Of String) = Me.CurrentSpeechItem.GetTextItems()

        'also add in the Constant Buttons' items
        If (ConstantButtons Is Nothing OrElse ConstantButtons.Length = 0) = False Then
            ' Constant button texts are added to the grammar so they can be spoken too.
            items.AddRange(ConstantButtons)
        End If
        If recognizer Is Nothing Then
            recognizer = New Recognizer(items)
        Else
            recognizer.LoadGrammar(items)
        End If

    End Sub
#End Region

#Region "Accessors"

    ''' <summary>
    ''' Gets the selected values in the SpeechControl, separated by a comma
    ''' </summary>
    Public Function GetValueResults() As String
        Dim results As New StringBuilder(8 * valueResult.Count)
        For Each value As String In valueResult
            results.Append(value)
            results.Append(",")
        Next
        If results.Length > 0 Then results.Remove(results.Length - 1, 1)
        Return results.ToString()
    End Function

    ''' <summary>
    ''' Gets the selected texts in the SpeechControl, separated by a comma
    ''' </summary>
    Public Function GetTextResults() As String
        Dim results As New StringBuilder(16 * textResult.Count)
        For Each value As String In textResult
            results.Append(value)
            results.Append(",")
        Next
        ' This drops the trailing comma, and no results give an empty string. For example, "Sport"
        ' then "Tennis" gives "Sport,Tennis".
        If results.Length > 0 Then results.Remove(results.Length - 1, 1)
        Return results.ToString()
    End Function

    Public Sub ClearResults()
        valueResult.Clear()
        textResult.Clear()
    End Sub

#End Region

    Public Sub StartListening()
        If (recognizer IsNot Nothing) Then
            ' Until a level with children has been shown there is no recognizer, and this does
            ' nothing.
            recognizer.StartListening()
        End If
    End Sub

    Public Sub StopListening()
        If (recognizer IsNot Nothing) Then
            recognizer.StopListening()
        End If
    End Sub

    Public Sub ReturnToRoot()
        ' A Nothing root clears the panel.
        Me.CurrentSpeechItem = Me.RootSpeechItem
    End Sub

    Public Delegate Sub EndOfLogicTreeEventHandler()
End Class
