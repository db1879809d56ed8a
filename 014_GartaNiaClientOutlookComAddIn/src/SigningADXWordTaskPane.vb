' Word version of the signing task pane, built like the Excel one except that it always applies a
' fixed DotNetBar style, tinted only by the user's color. Load sets the caption, stores the
' current document from AddinModule and then sets IsLoaded, while closing shows the ribbon button
' again and clears the signing flags.
Imports AddinExpress.WD
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.UsageLists

Public Class SigningADXWordTaskPane
    Inherits ADXWordTaskPane

    Public Property CurrentDocument As MostRecentlyUsedDocument

    ''' <summary>
    ''' Set to True only at the end of Load, after CurrentDocument is filled.
    ''' </summary>
    Private Property IsLoaded As Boolean

    Public Sub New()

        MyBase.New()


        'This call is required by the designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Initialize()
    End Sub

    Public Sub Initialize()

        If Not DesignMode Then

            Try
                If Settings.SharedProvider Is Nothing Then
                    Settings.SharedProvider = Common.MyApplication.Provider
                End If
                DevComponents.DotNetBar.StyleManager.ChangeStyle(DevComponents.DotNetBar.eStyle.Office2016WhiteHighlight, Color.Empty)
                If Not Common.MyApplication.ApplicationUserPreferences.IsColorEmpty Then
                    DevComponents.DotNetBar.StyleManager.ColorTint = Common.MyApplication.ApplicationUserPreferences.StyleColor
                End If
            Catch ex As Exception
            End Try

            SigningPanelControl1.ParentWordTaskPane = Me

        End If
    End Sub

    Private Sub SigningADXWordTaskPane_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        SetLabels()

        CurrentDocument = AddinModule.GetCurrentDocument()

        IsLoaded = True

    End Sub

    Private Sub SigningADXWordTaskPane_ADXCloseButtonClick(sender As Object, e As ADXCloseButtonClickEventArgs) Handles Me.ADXCloseButtonClick
        AddinModule.IsSigningShown = False
        AddinModule.SigningAdxRibbonButton.Visible = True

        Try
            ' Signing is disabled only when an engine provider exists, and any exception here is
            ' swallowed.
            If Engine.Provider IsNot Nothing Then
                AddinModule.IsSigningEnabled = False

            End If
        Catch ex As Exception
        End Try


    End Sub

    Private Sub SetLabels()

        ' Without a shared provider the caption is left unchanged.
        If Not DesignMode AndAlso Settings.SharedProvider IsNot Nothing Then
            Text = Label.GetLabel("@Sign_Signing")
        End If

    End Sub


End Class
