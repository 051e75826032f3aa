' Activates a product license from a key typed into four five-character boxes. The register
' handler checks the parts and joins them with hyphens. It then asks the remote key service for an
' encrypted key, imports that key locally with the stored auth token, and finally registers the
' key with the service. Every failure shows a message and leaves the handler. The text and focus
' handlers move the user from box to box, selecting the existing text so that typing replaces it.
' Option Compare Text makes string comparisons here case-insensitive.
Option Compare Text

Public Class frmLicenseActivate
    ''' <summary>
    ''' Passed as the first argument to ImportKey when the encrypted key from the service is
    ''' imported.
    ''' </summary>
    Private p_AuthToken As String = "YOUR-LICENSE-AUTH-TOKEN"

    Private Sub cmdRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRegister.Click
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' Each part must be exactly five characters after trimming, so " ABCDE " passes. Because
        ' Or does not short-circuit, all eight tests always run.
        If txtLicenseKeyPart1.Text.Trim.Equals(String.Empty) Or txtLicenseKeyPart1.Text.Trim.Length.Equals(5) = False Or _
                txtLicenseKeyPart2.Text.Trim.Equals(String.Empty) Or txtLicenseKeyPart2.Text.Trim.Length.Equals(5) = False Or _
                txtLicenseKeyPart3.Text.Trim.Equals(String.Empty) Or txtLicenseKeyPart3.Text.Trim.Length.Equals(5) = False Or _
                txtLicenseKeyPart4.Text.Trim.Equals(String.Empty) Or txtLicenseKeyPart4.Text.Trim.Length.Equals(5) = False Then
            System.Windows.Forms.MessageBox.Show("Invalid Activation Key.", "Health Outcomes Scoring Software 5.0")
            Windows.Forms.Cursor.Current = Cursors.Default
            Exit Sub
        End If

        Dim oScoringKeyService As New QMRemote.ScoringKeyService
        Dim oKeyPackage As New QMRemote.KeyPackage
        Dim EncryptedKey As String = String.Empty
        ' For example, the parts ABCDE, FGHIJ, KLMNO and PQRST give "ABCDE-FGHIJ-KLMNO-PQRST".
        ' This 23-character string is sent both to GetActivationKey and to RegisterActivationKey.
        Dim LicenseKey As String = txtLicenseKeyPart1.Text.Trim & "-" & txtLicenseKeyPart2.Text.Trim & "-" & txtLicenseKeyPart3.Text.Trim & "-" & txtLicenseKeyPart4.Text.Trim
        Try
            ' Sets a 30000 ms (30 second) limit on each service call, so a slow server ends in the
            ' outer catch instead of hanging the form.
            oScoringKeyService.Timeout = 30000
            If oScoringKeyService.IsWebServiceOnline() Then
                Try
                    oKeyPackage = oScoringKeyService.GetActivationKey(LicenseKey)
                    ' When the service rejects the key, its ErrorMessage is shown and the form
                    ' closes without importing anything.
                    If oKeyPackage.Success Then
                        EncryptedKey = oKeyPackage.EncryptedKey
                    Else
                        System.Windows.Forms.MessageBox.Show(oKeyPackage.ErrorMessage, "Health Outcomes Scoring Software 5.0")
                        Windows.Forms.Cursor.Current = Cursors.Default
                        Me.Close()
                        Exit Sub
                    End If
                Catch Ex As Exception
                    System.Windows.Forms.MessageBox.Show("Error with activation key: " & Ex.ToString, "Health Outcomes Scoring Software 5.0")
                    Windows.Forms.Cursor.Current = Cursors.Default
                    Me.Close()
                    Exit Sub
                End Try
                ' A package that reports success but has an empty EncryptedKey is still treated as
                ' an invalid key.
                If EncryptedKey = "" Then
                    System.Windows.Forms.MessageBox.Show("Invalid activation key", "Health Outcomes Scoring Software 5.0")
                    Windows.Forms.Cursor.Current = Cursors.Default
                    Me.Close()
                    Exit Sub
                End If
                Try
                    Dim oLicense As New QMLicensingV2.LicenseKey
                    ' The import comes before registration. If the import throws, only the message
                    ' is shown and the handler exits, so the service is never asked to register
                    ' the key and the form stays open.
                    oLicense.ImportKey(p_AuthToken, QMLicensingV2.QMLicenseTypes.HOS, EncryptedKey)
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                    Exit Sub
                End Try
                Try
                    ' Registration runs only after the local import has succeeded. A False result
                    ' closes the form with a retry message.
                    If oScoringKeyService.RegisterActivationKey(LicenseKey) = False Then
                        System.Windows.Forms.MessageBox.Show("Error Registering Key.  Please Try Again.", "Health Outcomes Scoring Software 5.0")
                        Windows.Forms.Cursor.Current = Cursors.Default
                        Me.Close()
                        Exit Sub
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                    Exit Sub
                End Try

            Else
                ' When the service reports itself offline, the form stays open so the user can
                ' retry once the connection is back.
                System.Windows.Forms.MessageBox.Show("Error activating key.  Please make sure your internet connection is online and try again.", "Health Outcomes Scoring Software 5.0")
                Windows.Forms.Cursor.Current = Cursors.Default
                Exit Sub
            End If
        Catch ex As Exception
            ' Catches exceptions from setting the timeout or from IsWebServiceOnline; the inner
            ' blocks handle their own calls.
            System.Windows.Forms.MessageBox.Show("Error activating key.  Please make sure your internet connection is online and try again." & vbCrLf & ex.Message, "Health Outcomes Scoring Software 5.0")
            Exit Sub
        End Try
        System.Windows.Forms.MessageBox.Show("Activation Key Loaded", "Health Outcomes Scoring Software 5.0")
        Windows.Forms.Cursor.Current = Cursors.Default
        Me.Close()
        ' After a successful activation, calls ShowLicenses on the default frmLicenseInformation
        ' instance.
        frmLicenseInformation.ShowLicenses()
        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub txtLicenseKeyPart1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLicenseKeyPart1.GotFocus
        ' Selecting all the text on focus means a retyped part overwrites the old one instead of
        ' being appended to it.
        txtLicenseKeyPart1.SelectAll()
    End Sub

    Private Sub txtLicenseKeyPart2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLicenseKeyPart2.GotFocus
        txtLicenseKeyPart2.SelectAll()
    End Sub

    Private Sub txtLicenseKeyPart3_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLicenseKeyPart3.GotFocus
        txtLicenseKeyPart3.SelectAll()
    End Sub

    Private Sub txtLicenseKeyPart4_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLicenseKeyPart4.GotFocus
        txtLicenseKeyPart4.SelectAll()
    End Sub

    Private Sub txtLicenseKeyPart1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLicenseKeyPart1.TextChanged
        ' The untrimmed length is checked here, so the fifth character typed moves focus to the
        ' next box. That box has its text selected, so typing replaces it.
        If txtLicenseKeyPart1.Text.Length = 5 Then
            txtLicenseKeyPart2.Focus()
            txtLicenseKeyPart2.SelectAll()
        End If
    End Sub

    Private Sub txtLicenseKeyPart2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLicenseKeyPart2.TextChanged
        If txtLicenseKeyPart2.Text.Length = 5 Then
            txtLicenseKeyPart3.Focus()
            txtLicenseKeyPart3.SelectAll()
        End If
    End Sub

    Private Sub txtLicenseKeyPart3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLicenseKeyPart3.TextChanged
        If txtLicenseKeyPart3.Text.Length = 5 Then
            txtLicenseKeyPart4.Focus()
            txtLicenseKeyPart4.SelectAll()
        End If
    End Sub

    Private Sub txtLicenseKeyPart4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLicenseKeyPart4.TextChanged
        If txtLicenseKeyPart4.Text.Length = 5 Then
            ' The last box hands focus to the register button, so Enter or Space can submit the
            ' key.
            cmdRegister.Focus()
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub frmLicenseActivate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Focus()
    End Sub
End Class
