Option Strict Off
Option Explicit On
''' <summary>
''' Creating the default instance unpacks all five files into the temp folder.
''' </summary>
Friend Module UpgradeSupport
	'''<summary>
	'''Used to hold the reference to the default instance of clsMain.
	'''</summary>
	Friend clsMain_definst As clsMain = New clsMain()
End Module
