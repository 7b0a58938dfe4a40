Partial Class dlgSketch
    Inherits System.Windows.Forms.Form

    Friend WithEvents PC24 As System.Windows.Forms.Panel
    Friend WithEvents PC2 As System.Windows.Forms.Panel
    Friend WithEvents PC8 As System.Windows.Forms.Panel
    Friend WithEvents PC5 As System.Windows.Forms.Panel
    Friend WithEvents PC13 As System.Windows.Forms.Panel
    Friend WithEvents PC23 As System.Windows.Forms.Panel
    Friend WithEvents PC4 As System.Windows.Forms.Panel
    Friend WithEvents PC14 As System.Windows.Forms.Panel
    Friend WithEvents PC19 As System.Windows.Forms.Panel
    Friend WithEvents PC7 As System.Windows.Forms.Panel
    Friend WithEvents PC15 As System.Windows.Forms.Panel
    Friend WithEvents PC22 As System.Windows.Forms.Panel
    Friend WithEvents btnWallOtherColors As System.Windows.Forms.Button
    Friend WithEvents PicWallPreview As System.Windows.Forms.PictureBox
    Friend WithEvents ComboWallPaint As System.Windows.Forms.ComboBox
    Friend WithEvents GroupWallReflection As System.Windows.Forms.GroupBox
    Friend WithEvents OptWallReflession3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWallReflession2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWallReflession1 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWallReflession0 As System.Windows.Forms.RadioButton
    Friend WithEvents ColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents ImageListWallTextures As System.Windows.Forms.ImageList
    Friend WithEvents btnDoor As System.Windows.Forms.Button
    Friend WithEvents btnLigth As System.Windows.Forms.Button
    Friend WithEvents btnCamera As System.Windows.Forms.Button
    Friend WithEvents PanelCamera As System.Windows.Forms.Panel
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents lblHeigth As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents PanelWinDoor As System.Windows.Forms.Panel
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents OptWinDoor1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PicDoorW As System.Windows.Forms.PictureBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PicDoorH As System.Windows.Forms.PictureBox
    Friend WithEvents OptWinDoor3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWinDoor2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWinDoor4 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWinDoor5 As System.Windows.Forms.RadioButton
    Friend WithEvents lblWinD As System.Windows.Forms.Label
    Friend WithEvents PicWinD As System.Windows.Forms.PictureBox
    Friend WithEvents LVWinDoor1 As System.Windows.Forms.ListView
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents ImageListWinDoor1 As System.Windows.Forms.ImageList
    Friend WithEvents PicWinH As System.Windows.Forms.PictureBox
    Friend WithEvents PicWinW As System.Windows.Forms.PictureBox

End Class
