''' <summary>
''' Version numbers are unvalidated strings; every field starts as Nothing.
''' </summary>
Public Class CYRIBEXSystemCommon
	'システム種別
	Public SystemName As String
	'MajorVerion
	Public VersionMajorNo As String
	'MinorVerion
	Public VersionMinorNo As String
	'RevisionVerion
	Public VersionRevisionNo As String
	'プログラム種別
	Public PGName As String
End Class
