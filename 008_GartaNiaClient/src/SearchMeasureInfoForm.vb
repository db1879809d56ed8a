''' <summary>
''' Shows how long a search spent in each stage. Callers set the two result strings and the four
''' timing properties before the form loads. On Load, the form fills the value labels, hides any
''' empty result line and shrinks its height to match, then sets localized captions through
''' SetupLabels. Pressing Escape closes the form.
''' </summary>
Public Class SearchMeasureInfoForm
    Public Property SearchResults As String
    Public Property RefineResults As String
    Public Property SearchEngineTime As Long
    Public Property SQLServerTime As Long
    Public Property WebServerNetworkTime As Long
    Public Property UITime As Long


    Private Sub SearchMeasureInfoForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SearchResultsLabel.Text = SearchResults
        RefineLabel.Text = RefineResults

        If String.IsNullOrEmpty(SearchResults) Then SearchResultsLabel.Hide()
        If String.IsNullOrEmpty(RefineResults) Then RefineLabel.Hide()

        ' If both strings are empty the height becomes 210, and if only RefineResults is empty it
        ' becomes 240. If only SearchResults is empty, the designer height is kept.
        If String.IsNullOrEmpty(SearchResults) AndAlso String.IsNullOrEmpty(RefineResults) Then
            Height = 210
        ElseIf Not String.IsNullOrEmpty(SearchResults) AndAlso String.IsNullOrEmpty(RefineResults) Then
            Height = 240
        End If

        ' Each timing is divided by 1000 to show seconds, then padded to eight characters so the
        ' values line up. For example, 1500 becomes " 1.5      ".
        EngineTimeValueLabelX.Text = String.Format(" {0} ", Convert.ToString(SearchEngineTime / 1000.0).PadRight(8, " "c))
        SQLServerTimeValueLabelX.Text = String.Format(" {0} ", Convert.ToString(SQLServerTime / 1000.0).PadRight(8, " "c))
        WebServerTimValueLabelX.Text = String.Format(" {0} ", Convert.ToString(WebServerNetworkTime / 1000.0).PadRight(8, " "c))
        UITimeValueLabelX.Text = String.Format(" {0} ", Convert.ToString(UITime / 1000.0).PadRight(8, " "c))
        ' The total adds the raw values before dividing, so 1500 plus 250 shows as 1.75.
        TotalValueLabelX.Text = String.Format(" {0} ", Convert.ToString((SearchEngineTime + SQLServerTime + WebServerNetworkTime + UITime) / 1000.0).PadRight(8, " "c))

        SetupLabels()
    End Sub

    Private Sub SetupLabels()
        EngineTimeLabelX.Text = Label.GetLabel("@General_SearchEngine") + ":"
        SQLTimeLabelX.Text = Label.GetLabel("@General_SQLServer") + ":"
        NEtworkTimeLabelX.Text = Label.GetLabel("@General_WebServerNetwork") + ":"
        UITimeLabelX.Text = Label.GetLabel("@General_UserInterface") + ":"
        TotalLabelX.Text = Label.GetLabel("@General_Total") + ":"

        ' The five unit labels all use the same lowercase "seconds" text.
        LabelX1.Text = Label.GetLabel("@General_SecondsLowCase")
        LabelX2.Text = Label.GetLabel("@General_SecondsLowCase")
        LabelX3.Text = Label.GetLabel("@General_SecondsLowCase")
        LabelX4.Text = Label.GetLabel("@General_SecondsLowCase")
        LabelX5.Text = Label.GetLabel("@General_SecondsLowCase")

        Text = Label.GetLabel("@General_SearchMeasuring")
    End Sub

    Private Sub SearchMeasureInfoForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Close()
        End If
    End Sub
End Class
