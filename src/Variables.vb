' Names of the task settings read by the form: scan prompts, data patterns, messages, stored
' procedure name and display flag, plus the custom-data key for packages.
Option Strict Off
Option Explicit On
Module Variables
	Public Const TST_SCAN_SEQUENCE As String = "SCANSEQUENCE"
	Public Const TST_DATA_PATTERN As String = "DATAPATTERN"
	Public Const TST_SCAN_MESSAGE As String = "SCANMESSAGE"
	Public Const TST_SP_NAME As String = "SPNAME"
	Public Const TST_DISPLAY_FORM As String = "DISPLAYFORM"
	''parameters
	Public Const PRM_PACKAGES As String = "UDPPACKAGE"
End Module
