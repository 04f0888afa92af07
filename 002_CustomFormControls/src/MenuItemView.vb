' Adds a public View setting to a standard tool strip menu item.
Imports System.Windows.Forms

Public Class MenuItemView
    Inherits ToolStripMenuItem

    Public View As System.Windows.Forms.View
End Class
