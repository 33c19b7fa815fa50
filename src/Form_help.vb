''' <summary>
''' Help window class with no members of its own; the ヘルプ menu item shows it.
''' </summary>
Public Class Form_help

End Class
