''' <summary>
''' Dialog frmMain shows modally once per year and from its menu.
''' </summary>
Friend Class frmDonation


End Class
