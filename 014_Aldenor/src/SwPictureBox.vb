' Helpers for a WinForms PictureBox. They load an image and return any error as text, and pick a
' size mode that shows small images at natural size and shrinks large ones. Resize and
' load-completed handlers keep that size mode current. A pie chart can be drawn into a fresh
' bitmap.
#Region " Imports "

Imports System.Windows.Forms

#End Region
Public Class SwPictureBox

#Region " Public Events "

#End Region

#Region " Properties "

#End Region

#Region " Methods "

    Public Shared Function Load(pbx As PictureBox, strImagePath As String) As String

        Try
            pbx.Load(strImagePath)

        Catch ex As Exception
            ' An empty return (line below) means success, and any other text is the load error.
            Return ex.Message
        End Try

        Return String.Empty

    End Function

    Public Shared Sub SetOptimalSizeMode(
        pbx As PictureBox)

        If pbx.Image Is Nothing Then Return
        ' Example: in a 120x90 box, a 100x80 image is centred unscaled, while a 200x80 image is
        ' zoomed to fit with its aspect ratio kept.
        If pbx.Image.Width <= pbx.Width AndAlso pbx.Image.Height <= pbx.Height Then
            pbx.SizeMode = PictureBoxSizeMode.CenterImage
        Else
            pbx.SizeMode = PictureBoxSizeMode.Zoom
        End If

    End Sub

    ' Apply the above settings for re-sizings AND image loads.
    Public Shared Sub AutoOptimalSizeMode(
        pbx As PictureBox)

        ' Each call adds another pair of handlers, so calling twice for one box runs
        ' SetOptimalSizeMode twice per event.
        AddHandler pbx.Resize, AddressOf SwPictureBox_Resize
        AddHandler pbx.LoadCompleted, AddressOf SwPictureBox_LoadCompleted
        ' Applied once now as well, because the box may already hold an image.
        SwPictureBox.SetOptimalSizeMode(pbx)

    End Sub

    Public Shared Sub DrawPieChart(
        percents() As Decimal,
        colors() As Color,
        pb As PictureBox,
        location As Point,
        pieSize As Size,
        Optional clearColor As Color = Nothing)

        Dim startAngle As Decimal
        Dim sweepAngle As Decimal

        ' The bitmap is sized to the control, so location and pieSize must keep the pie inside it.
        pb.Image = New Bitmap(pb.Width, pb.Height)
        Using g As Graphics = Graphics.FromImage(pb.Image)
            ' An omitted clearColor is the default Color, which matches Nothing here and falls
            ' back to the default control back colour.
            If clearColor = Nothing Then
                g.Clear(Control.DefaultBackColor)
            Else
                g.Clear(clearColor)
            End If

            ' colors is read in step with percents, so it needs at least as many entries.
            For intIndex As Integer = 0 To percents.Length - 1
                Using br As New SolidBrush(colors(intIndex))
                    ' Angles go from percent to degrees by *360/100. The -25 offset is -90
                    ' degrees, so the first slice starts at 12 o'clock, because GDI+ measures
                    ' angles clockwise from 3 o'clock. Example: for {50, 25}, slice one starts at
                    ' -90 and sweeps 180, and slice two starts at (50-25)*3.6 = 90 and sweeps 90.
                    g.FillPie(
                        brush:=br,
                        rect:=New Rectangle(location, pieSize),
                        startAngle:=CSng((((startAngle - 25) * 360) / 100)),
                        sweepAngle:=CSng(((percents(intIndex) * 360) / 100)))
                End Using

                startAngle = startAngle + percents(intIndex)
            Next
        End Using

    End Sub

#End Region

#Region " Private and Protected Methods "

    Private Shared Sub SwPictureBox_Resize(sender As Object, e As System.EventArgs)

        Call SwPictureBox.SetOptimalSizeMode(CType(sender, PictureBox))

    End Sub

    Private Shared Sub SwPictureBox_LoadCompleted(
        sender As Object,
        e As System.ComponentModel.AsyncCompletedEventArgs)

        Call SwPictureBox.SetOptimalSizeMode(CType(sender, PictureBox))

    End Sub

#End Region

End Class
