' Hosts a Protocol panel inside a winctrlV control and moves three of its settings (the two text
' fields and the pinversion selection) to and from the shared d.cfg store. The panel is created
' only in _fromXML, so the config, paint and delete calls rely on that having run first.
Imports System.Collections.Generic
Imports vpwidget
Imports vpe
Imports vppt
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing

Public Class ProtocolV
	Inherits winctrlV
	Public vpanel As Protocol
	Public Sub new()
		MyBase.new(ag.co(1280496457), ag.co(1280496570), ag.co(1280499236))
	End Sub
	Public Overrides Sub _fromXML(ByVal elem As xmlelement2)
		MyBase._fromXML(elem)
		vpanel = New Protocol
		addControl(vpanel)
	End Sub
	Public Overrides Function _tocfg(ByVal name As String) As String
		Dim nfo As New Dictionary(Of String, String)
		nfo(ag.co(1280496556)) = vpanel.sportdev.Text
		nfo(ag.co(1280496542)) = vpanel.nwaddress.Text
		nfo(ag.co(1280506098)) = vpanel.pinversion.SelectedIndex.ToString
		' The settings are saved here as a side effect, and the returned string is always empty.
		d.cfg.setEntry(ag.co(1280496457), nfo)
		Return String.Empty
	End Function
	Public Overrides Sub _frcfg(ByVal s As Dictionary(Of String, String))
		For Each kvp As KeyValuePair(Of String, String) In s
			' Keys that match none of the three cases are ignored.
			Select Case kvp.Key
				Case ag.co(1280496556)
					vpanel.sportdev.Text = kvp.Value
				Case ag.co(1280496542)
					vpanel.nwaddress.Text = kvp.Value
				Case ag.co(1280506098)
					vpanel.pinversion.SelectedIndex = vali(kvp.Value)
			End Select
		Next
	End Sub
	
	Public Overrides Sub _PaintF(ByVal tgfx As Graphics)
		vpanel.upd()
	End Sub
	
	Public Overrides Sub _del()
		MyBase._del()
		vpanel.del()
	End Sub
End Class
