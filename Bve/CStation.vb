' Declares a string-producing interface and a plain structure of public fields for one station
' entry; neither carries any behaviour.
Imports System.Collections.Specialized

#Region "証明記号の生成"
' 証明記号の生成
Public Interface ISuperimposedLetter
	Function CreateString() As StringCollection
End Interface
#End Region

''' <summary>
''' Being a Structure, assigning an SStation copies every field, so editing the copy leaves the
''' original unchanged.
''' </summary>
Public Structure SStation
	Public Principal As Boolean
	Public Dst As Integer
	Public Name As String
	Public Arrival As Integer
	Public Departure As Integer
	Public Wave As String
	Public WaveArr As String
	Public Door As Integer
	Public Stoppage As Integer
	Public CrowdSta As Integer
	Public PosBk As Single
	Public PosFw As Single
	Public SignDir As Integer
	Public Pos As Integer
	Public IsTerminal As Boolean
	Public IsUseSpp As Boolean
	Public TimetableIndex As Integer
End Structure
