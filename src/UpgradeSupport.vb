' Holds one shared default WinGridConstants instance that upgraded code can reference.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Module UpgradeSupport
	Friend wingridCAERPWinGridConstants_definst As wingridCAERPV1.WinGridConstants = New wingridCAERPV1.WinGridConstantsClass()
End Module
