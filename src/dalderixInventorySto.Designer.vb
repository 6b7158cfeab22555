Partial Class dalderixInventorySto
    Inherits System.Windows.Forms.Form

    Friend WithEvents MainMenu312 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem312 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem313 As System.Windows.Forms.MenuItem
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents MainMenu313 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem314 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem315 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu314 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem316 As System.Windows.Forms.MenuItem
End Class
