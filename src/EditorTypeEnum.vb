''' <summary>
''' Two editor types numbered from 1, leaving 0 without a name.
''' </summary>
Public Enum EditorTypeEnum
	Advance = 1
	Quick = 2
End Enum
