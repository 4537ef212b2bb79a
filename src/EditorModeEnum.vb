''' <summary>
''' Lists four editor output modes numbered from 1, so an unset value of 0 matches none of them.
''' </summary>
Public Enum EditorModeEnum
   XHTML = 1
   XHTMLBody = 2
   HTML = 3
   HTMLBody = 4
End Enum
