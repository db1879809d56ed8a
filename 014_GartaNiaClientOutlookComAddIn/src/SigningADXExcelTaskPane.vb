' Hosts the signing panel in an Excel task pane. Construction runs Initialize, which outside
' design mode fills the shared settings provider if it is empty, applies the user's style and
' color tint, and then links the panel back to this pane. Load sets the caption, and the close
' button shows the ribbon button again and clears the signing flags on AddinModule.
Imports AddinExpress.XL
Imports GartaNia.Fundamentals.Model

Public Class SigningADXExcelTaskPane
    Inherits ADXExcelTaskPane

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
                ' A shared provider that is already set is kept, and SetLabels only sets the
                ' caption when one exists.
                If Settings.SharedProvider Is Nothing Then
                    Settings.SharedProvider = Common.MyApplication.Provider
                End If
                DevComponents.DotNetBar.StyleManager.ChangeStyle(
                CommonFunctions.ConvertStyleToDevComponentsStyle(Common.MyApplication.ApplicationUserPreferences.Style), Color.Empty)
                If Not Common.MyApplication.ApplicationUserPreferences.IsColorEmpty Then
                    DevComponents.DotNetBar.StyleManager.ColorTint = Common.MyApplication.ApplicationUserPreferences.StyleColor
                End If
            Catch ex As Exception

            End Try

            ' This sits after the Try, so the panel is linked even when styling throws.
            SigningPanelControl1.ParentXLTaskPane = Me

        End If
    End Sub
    Private Sub SetLabels()

        If Not DesignMode AndAlso Settings.SharedProvider IsNot Nothing Then
            Text = Label.GetLabel("@Sign_Signing")
        End If

    End Sub

    Private Sub SigningADXExcelTaskPane_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetLabels()

    End Sub

    Private Sub SigningADXExcelTaskPane_ADXCloseButtonClick(sender As Object, e As ADXCloseButtonClickEventArgs) Handles Me.ADXCloseButtonClick
        AddinModule.IsSigningShown = False
        AddinModule.SigningAdxRibbonButton.Visible = True

        Try
            If Engine.Provider IsNot Nothing Then
                AddinModule.IsSigningEnabled = False

            End If
        Catch ex As Exception
        End Try

    End Sub
End Class
