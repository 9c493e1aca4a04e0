''' <summary>
''' Shows a donation request and lets the user either dismiss it or open a donation web page. On
''' load the message text is built and put into Label1; Button2 just hides the form, while Button1
''' opens the page through the operating system and then hides the form. Hiding instead of closing
''' leaves the form instance undisposed, so it can be shown again.
''' </summary>
Public Class frmDonation

    Private Sub frmDonation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
      Dim Tekst As String = "If you use AIFPC on a regular basis and think AIFPC is added value to your FS AI experience, then maybe consider to do a donation to help/support the further development of AIFPC." & vbCrLf & _
         "The development and testing of all these tools takes a lot of time and effort." & vbCrLf & vbCrLf & _
         "You can do a donation via PayPal using the button below and fill in the amount you think AIFPC is/will be worth to you." & vbCrLf & vbCrLf & _
         "This form will only be shown once. To go back to this form just click the 'Donate' menu on the main screen." & vbCrLf & vbCrLf & _
         "Thank you. Alex Morgan"
      Label1.Text = Tekst
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Hide()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The query string is already percent-encoded (for example %20 for spaces), so it is
        ' handed to the launcher unchanged.
        Dim url As String = "https://www.paypal.com/cgi-bin/webscr?cmd=_donations&business=YOUR_PAYPAL_BUTTON_ID&lc=NL&item_name=AIFPC%20Donation&item_number=AIFPC&currency_code=USD&bn=PP%2dDonationsBF%3abtn_donate_LG%2egif%3aNonHosted"
        ' .NET Framework's default shell execute opens the URL in the default browser. Mono's
        ' shell execute opens no URL, so there the desktop's xdg-open is started with it.
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            System.Diagnostics.Process.Start("xdg-open", url)
        Else
            System.Diagnostics.Process.Start(url)
        End If
        ' Reached only if Process.Start returns normally; if it throws, the form stays visible.
        Me.Hide()
    End Sub
End Class
