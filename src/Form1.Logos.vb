Imports System
Imports System.ComponentModel
Imports System.IO.Ports
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Friend WithEvents lets other parts of the partial Form1 reach these picture boxes and attach
    ''' handlers to them through Handles clauses.
    ''' </summary>
    Friend WithEvents picBradeza As System.Windows.Forms.PictureBox
    Friend WithEvents picGarneno As System.Windows.Forms.PictureBox
    Friend WithEvents picAlsara As System.Windows.Forms.PictureBox
    Friend WithEvents picLanvovex As System.Windows.Forms.PictureBox
#End Region

End Class
