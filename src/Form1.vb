' On load, converts today's date to the Shamsi calendar and shows it as year/month/day.
Imports System.DateTime

Public Class Form1

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim hd As New HijriSH
        ' Setting this property immediately recomputes the Shamsi year, month and day.
        hd.SetGregorianDate = Now.Date
        MsgBox(hd.GetShamsiDate(HijriSH.DateFormat.ShortDate))
    End Sub
End Class
