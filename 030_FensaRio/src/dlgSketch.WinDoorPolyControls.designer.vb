Partial Class dlgSketch
    Inherits System.Windows.Forms.Form

    Friend WithEvents ImageListWinDoor2 As System.Windows.Forms.ImageList
    Friend WithEvents ImageListWinDoor3 As System.Windows.Forms.ImageList
    Friend WithEvents LVWinDoor3 As System.Windows.Forms.ListView
    Friend WithEvents LVWinDoor2 As System.Windows.Forms.ListView
    Friend WithEvents btnExpandWall As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnExpandDoor As Infragistics.Win.Misc.UltraButton
    Friend WithEvents PicPreviewWinDoor As System.Windows.Forms.PictureBox
    Friend WithEvents LVWallTexture As System.Windows.Forms.ListView
    Friend WithEvents PanelPoly As System.Windows.Forms.Panel
    Friend WithEvents LVPolyTexture As System.Windows.Forms.ListView
    Friend WithEvents btnExpandPoly As Infragistics.Win.Misc.UltraButton
    Friend WithEvents GroupPolyReflection As System.Windows.Forms.GroupBox
    Friend WithEvents OptPolyReflession3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptPolyReflession2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptPolyReflession1 As System.Windows.Forms.RadioButton
    Friend WithEvents OptPolyReflession0 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents OptPoly1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupPolySmartPaint As System.Windows.Forms.GroupBox
    Friend WithEvents PanelPolyColors As System.Windows.Forms.Panel
    Friend WithEvents btnPolyOtherColors As System.Windows.Forms.Button
    Friend WithEvents PP1 As System.Windows.Forms.Panel
    Friend WithEvents PP16 As System.Windows.Forms.Panel
    Friend WithEvents PP18 As System.Windows.Forms.Panel
    Friend WithEvents PP10 As System.Windows.Forms.Panel
    Friend WithEvents PP3 As System.Windows.Forms.Panel
    Friend WithEvents PP21 As System.Windows.Forms.Panel
    Friend WithEvents PP25 As System.Windows.Forms.Panel
    Friend WithEvents PP11 As System.Windows.Forms.Panel
    Friend WithEvents PP9 As System.Windows.Forms.Panel
    Friend WithEvents PP17 As System.Windows.Forms.Panel
    Friend WithEvents PP6 As System.Windows.Forms.Panel
    Friend WithEvents PP12 As System.Windows.Forms.Panel
    Friend WithEvents PP20 As System.Windows.Forms.Panel
    Friend WithEvents PP24 As System.Windows.Forms.Panel
    Friend WithEvents PP2 As System.Windows.Forms.Panel
    Friend WithEvents PP8 As System.Windows.Forms.Panel
    Friend WithEvents PP5 As System.Windows.Forms.Panel
    Friend WithEvents PP13 As System.Windows.Forms.Panel
End Class
