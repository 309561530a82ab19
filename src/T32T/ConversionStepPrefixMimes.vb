Imports System.Text
Imports System.Text.RegularExpressions
Imports com.sap.bi.et.common

Namespace T32T
	Friend Class ConversionStepPrefixMimes
		Inherits ConversionStep
		
		
		Public Sub New(ByVal iNo As Integer, ByVal idtaSteplist As CONVERSIONLOG.CONVERSIONSTEPDataTable, ByVal iTraceSW As TraceSwitch)
			MyBase.New()
			Me.Init(iNo, "PrefixMimes", idtaSteplist, iTraceSW)
		End Sub
		
		Friend Overrides Function Execute() As Boolean
			Dim ok As Boolean
			Dim lTextout As String
			Dim lReplBWMime As String
			
			ResetList()
			
			lTextout = Me.oTextIn

			'--- make sure lReplMime is REPMIME
			lReplBWMime = "bwmimerep:///sap/bw/mime/"

			'--- from        /sap/bw/mime  to    REPMIME/sap/bw/mime
			lTextout = DoRegEx(lTextout, "([""' ])/sap/bw/mime/?", "$1" & lReplBWMime, RegexOptions.IgnoreCase)

			'--- from        /mime         to    REPMIME/sap/bw/mime
			lTextout = DoRegEx(lTextout, "([""' ])/mime/?", "$1" & lReplBWMime, RegexOptions.IgnoreCase)

			'--- from        mime/         to    REPMIME/sap/bw/mime
			lTextout = DoRegEx(lTextout, "([""' ])mime/", "$1" & lReplBWMime, RegexOptions.IgnoreCase)

			'--- from        sap/bw/mime/  to    REPMIME/sap/bw/mime
			lTextout = DoRegEx(lTextout, "([""' ])sap/bw/mime/", "$1" & lReplBWMime, RegexOptions.IgnoreCase)

			oTextOut = lTextout
			oState = IWADConversion.EnumState.Executed
			ok = True
			Return ok
		End Function
		
		Private Sub RecordEntry(ByVal iCount As Integer, ByVal lPrior As String, ByVal lStep As String, ByVal iMatch As Match, ByVal iComment As String)
			
			Dim lRow As Integer
			Dim lCol As Integer
			
			' The row and column are computed in the text after the replacement. The match index
			' from the prior text still points to the same place, because the replacement starts
			' at that index.
			Call BExTextServices.Index2LinePos(lStep, iMatch.Index, lRow, lCol)

			Call RecordStep(oTraceSW, IWADConversionStep.EnumStepState.OK, iComment, iMatch.Index, lRow, lCol, iMatch.Length, lPrior, lStep, iMatch.ToString)

		End Sub
		
		Private Function DoRegEx(ByVal iInput As String, ByVal iInpat As String, ByVal iRepat As String, Optional ByVal iOptions As System.Text.RegularExpressions.RegexOptions = RegexOptions.None) As String
			
			Dim lResults As String
			Dim lCount As Integer

			Dim lReg As Regex
			Dim lMatch As Match
			
			lReg = New Regex(iInpat, iOptions)
			
			' Each pass rescans the current text and replaces only the first match. This gives
			' every occurrence its own log entry. The loop ends when nothing matches or when
			' cEndlesslimit passes have run.
			lResults = iInput
			lCount = 0
			Do While (lReg.Matches(lResults).Count > 0) And (lCount < cEndlesslimit) 'only do a maximum of 100 cycles to avoid danger of locking up!
				lCount = lCount + 1
				lMatch = lReg.Match(lResults, 0) 'to catch some info for recordstep
				' oCount is inherited and is not reset here, so step entries keep counting across
				' all four DoRegEx calls.
				oCount = oCount + 1
				Dim lPrior As String
				lPrior = lResults
				lResults = lReg.Replace(lResults, iRepat, 1)

				RecordEntry(oCount, lPrior, lResults, lMatch, "bi:jspattribute & " & lMatch.Value)
			Loop
			Return lResults
		End Function
		
		Private Function DoRegExEnc(ByVal iInput As String, ByVal iInpat As String, ByVal iRepat As String) As String
			
			Dim lResults As String
			Dim lCount As Integer

			Dim lReg As Regex
			Dim lMatch As Match
			
			lReg = New Regex(iInpat)
			
			lResults = iInput
			lCount = 0
			Do While (lReg.Matches(lResults).Count > 0) And (lCount < cEndlesslimit) 'only do a maximum of 100 cycles to avoid danger of locking up!
				lCount = lCount + 1
				lMatch = lReg.Match(lResults, 0) 'to catch some info for recordstep
				oCount = oCount + 1
				Dim lPrior As String
				lPrior = lResults
				If lMatch.Success Then
					lResults = lResults.Remove(lMatch.Index, lMatch.Length)
					Dim lRepatENC As String
					lRepatENC = iRepat.Replace("$1", EscapingServices.EncStringUTF7(lMatch.Groups(1).Value))
					lResults = lResults.Insert(lMatch.Index, lRepatENC)
				End If
				lResults = lReg.Replace(lResults, iRepat, 1)

				RecordEntry(oCount, lPrior, lResults, lMatch, "bi:jspattribute & " & lMatch.Value)
			Loop
			Return lResults
		End Function
		
	End Class
End Namespace
