Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Holds the faces of the nine toolbar buttons, which Connect takes from the picture boxes. The
''' art is missing: each picture is a blank 16x16 placeholder.
''' </summary>
Public Class frmPictures
    Inherits Form

    Friend PictureBox1 As New PictureBox
    Friend PictureBox2 As New PictureBox
    Friend PictureBox3 As New PictureBox
    Friend PictureBox4 As New PictureBox
    Friend PictureBox5 As New PictureBox
    Friend PictureBox6 As New PictureBox
    Friend PictureBox7 As New PictureBox
    Friend PictureBox8 As New PictureBox
    Friend PictureBox9 As New PictureBox

    Public Sub New()
        ShowInTaskbar = False
        For Each box As PictureBox In New PictureBox() {PictureBox1, PictureBox2, PictureBox3, PictureBox4, PictureBox5, PictureBox6, PictureBox7, PictureBox8, PictureBox9}
            box.Size = New Size(16, 16)
            box.Image = New Bitmap(16, 16)
            Controls.Add(box)
        Next
    End Sub
End Class
