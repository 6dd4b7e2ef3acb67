' Focuses a control, selecting all of a TextBox's text first so that new typing replaces the old
' entry.
Option Strict Off
Option Explicit On
Module modMain
	Public Sub ShiftFocus(ByVal oControl As Windows.Forms.Control)
		If (TypeOf oControl Is TextBox) Then
			CType(oControl, TextBox).SelectAll()
		End If
		
		oControl.Focus()
		
	End Sub
	
End Module
