' The signing helpers that the Office add-in (014) and the client (008) call and no file holds:
' the signing types in use, the signature placeholder picture and the form of signer role types.
' Written from their callers, only the members they use.
Namespace Global.GartaNia.SigningHelperFunctions
    Partial Public NotInheritable Class SignigFunctions
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The signing types the user may request: by the setting EnabledSigningTypes (electronic,
        ''' MitID or both), and none without a licence for electronic signing.
        ''' </summary>
        Public Shared Function GetAllowedSigningTypes() As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of SigningEnums.SigningType)
            Dim types As New Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of SigningEnums.SigningType)
            Dim license As Global.GartaNia.Fundamentals.Model.License.License = Global.GartaNia.Client.Common.MyApplication.License
            If license Is Nothing OrElse Not license.HasModule(Global.GartaNia.Fundamentals.Model.License.LicenseType.ESigning) Then Return types
            Select Case Global.GartaNia.Fundamentals.Model.Settings.GetDropDownValue(Global.GartaNia.Fundamentals.Model.Setting.SettingEnum.EnabledSigningTypes)
                Case Global.GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.EnabledSigningTypes_OnlyElectronic
                    types.Add(SigningEnums.SigningType.Electronic)
                Case Global.GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.EnabledSigningTypes_OnlyNemId
                    types.Add(SigningEnums.SigningType.MitID)
                Case Global.GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.EnabledSigningTypes_Both
                    types.Add(SigningEnums.SigningType.Electronic)
                    types.Add(SigningEnums.SigningType.MitID)
            End Select
            Return types
        End Function

        ''' <summary>
        ''' Draws the placeholder picture of a signature field (the role type, role and number of the
        ''' signer, and a line to sign on; with the date for the dated signature types) into a PNG
        ''' file in the Signing folder of homeDirectory and returns its path. withFrame draws a frame
        ''' around the field.
        ''' </summary>
        Public Shared Function GenerateSignatureImage(homeDirectory As String, signerRoleType As Global.GartaNia.Fundamentals.Model.Signing.SignerRoleType,
                                                      signerRole As Global.GartaNia.Fundamentals.Model.Signing.SignerRole, signerRoleIndex As Integer,
                                                      signatureType As SigningEnums.SignatureType, withFrame As Boolean) As String
            Dim folder As String = IO.Path.Combine(homeDirectory, "Signing")
            IO.Directory.CreateDirectory(folder)
            Dim path As String = IO.Path.Combine(folder, Guid.NewGuid().ToString() & ".png")
            Dim text As String = String.Join(" ", {If(signerRoleType Is Nothing, "", signerRoleType.DisplayName), If(signerRole Is Nothing, "", signerRole.DisplayName), (signerRoleIndex + 1).ToString()}).Trim()
            Select Case signatureType
                Case SigningEnums.SignatureType.SignatureWithDate, SigningEnums.SignatureType.SignatureWithDateAndLine, SigningEnums.SignatureType.SignatureWithDateAndLineAndUserName, SigningEnums.SignatureType.CurrentDate
                    text &= " - " & Date.Today.ToShortDateString()
            End Select
            Using bitmap As New System.Drawing.Bitmap(240, 60)
                Using graphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bitmap)
                    graphics.Clear(System.Drawing.Color.White)
                    Using font As New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 9)
                        graphics.DrawString(text, font, System.Drawing.Brushes.Black, 4, 4)
                    End Using
                    graphics.DrawLine(System.Drawing.Pens.Black, 4, 50, 236, 50)
                    If withFrame Then graphics.DrawRectangle(System.Drawing.Pens.Gray, 0, 0, 239, 59)
                End Using
                bitmap.Save(path, System.Drawing.Imaging.ImageFormat.Png)
            End Using
            Return path
        End Function
    End Class

    ''' <summary>The signer role types window: lists the role types and adds new ones.</summary>
    Partial Public NotInheritable Class SigningHelper
        Private Sub New()
        End Sub

        Public Shared Sub ShowSignerRoleTypeForm()
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Global.GartaNia.Client.Common.MyApplication.Provider
            If provider Is Nothing Then Return
            Using form As New System.Windows.Forms.Form() With {.Text = Global.GartaNia.Fundamentals.Label.GetLabel("@Signing_SignerRoleTypes"), .ClientSize = New System.Drawing.Size(320, 300),
                                                                .StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen, .ShowInTaskbar = False}
                Dim list As New System.Windows.Forms.ListBox() With {.Dock = System.Windows.Forms.DockStyle.Fill}
                Dim nameBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Bottom}
                Dim addButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Add")}
                Dim fill As Action = Sub()
                                         list.Items.Clear()
                                         For Each roleType As Global.GartaNia.Fundamentals.Model.Signing.SignerRoleType In Global.GartaNia.Fundamentals.Model.Signing.SignerRoleType.LoadAll(provider)
                                             list.Items.Add(roleType.DisplayName)
                                         Next
                                     End Sub
                AddHandler addButton.Click, Sub()
                                                Dim name As String = nameBox.Text.Trim()
                                                If name = "" Then Return
                                                Dim roleType As Global.GartaNia.Fundamentals.Model.Signing.SignerRoleType = Global.GartaNia.Fundamentals.Model.Signing.SignerRoleType.Create(provider)
                                                roleType.RoleTypeName = name
                                                roleType.Save()
                                                nameBox.Clear()
                                                fill()
                                            End Sub
                form.Controls.Add(list)
                form.Controls.Add(nameBox)
                form.Controls.Add(addButton)
                fill()
                form.ShowDialog(System.Windows.Forms.Form.ActiveForm)
            End Using
        End Sub
    End Class
End Namespace
