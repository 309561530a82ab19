Imports System.IO
Imports com.sap.bi.et.wad.conv

''' <summary>
''' Does the host program's part: creates the library's converters and dialogs on an input file
''' and shows them.
'''   jsp FILE   the JSP import wizard on the page
'''   t3x FILE   the 3.x template conversion controls on the template
''' </summary>
Module Program

    Sub Main(ByVal iArgs As String())
        Application.EnableVisualStyles()
        Select Case If(iArgs.Length > 0, iArgs(0), "")
            Case "jsp"
                Dim lDialog As New WADdlgConversionIn()
                lDialog.ConverterIn10 = New J2T.J2TConverterIn10()
                lDialog.TextIn = File.ReadAllText(iArgs(1))
                Application.Run(lDialog)
            Case "t3x"
                Dim lConverter As New T32T.T32TConverterIn10()
                Dim lForm As New Form()
                lForm.Text = lConverter.ConversionLabel
                lForm.Size = New Drawing.Size(900, 700)
                Dim lVerbose As New WADctlConversionVerbose()
                lVerbose.Dock = DockStyle.Fill
                Dim lShort As New CtlConversionShort()
                lShort.Dock = DockStyle.Top
                lForm.Controls.Add(lVerbose)
                lForm.Controls.Add(lShort)
                lShort.Converter = lConverter
                lShort.TextIn = File.ReadAllText(iArgs(1))
                lVerbose.Converter = lConverter
                AddHandler lForm.Shown, Sub() lShort.Execute()
                Application.Run(lForm)
            Case Else
                Console.WriteLine("usage: example jsp FILE | t3x FILE")
        End Select
    End Sub

End Module
