' Loads the viewer's chart and display settings from SW21.ini in the program folder into the
' shared StrViewData structure, and passes language text lookups on to Main. ReadIniFile reads one
' line at a time. When a line holds a known section header, the matching block reads the following
' Key=Value lines up to a blank line and writes each known key into StrViewData. Reading stops at
' end of file or at a line containing [END]. StrViewData is not cleared first, so keys missing
' from the file keep whatever values the structure already held.
Option Strict On
Public Class INI
    ''' <summary>
    ''' Forwards to Main.ReadLanguageFile, which searches the language text loaded at startup by
    ''' ReadLanguageFromFile.
    ''' </summary>
    Shared Function ReadLanguageFile(ByVal language As String, ByVal chapter As String, ByVal index As String) As String
        Return Main.ReadLanguageFile(chapter, index)
    End Function

    ''' <summary>
    ''' Returns the text after the first = of the matching entry. It returns three spaces when the
    ''' chapter or entry is not found and ? when the lookup throws, as Main.ReadLanguageFile does.
    ''' </summary>
    Shared Function ReadLanguageFile(ByVal Title As String, ByVal Number As String) As String
        Return Main.ReadLanguageFile(Title, Number)
    End Function
End Class

''' <summary>
''' The viewer's settings read from SW21.ini.
''' </summary>
Public Structure strChartIniData
    ''' <summary>
    ''' Filled by ReadIniFile from the [GraphNN], [SelectedGraph], [Rectangle], [Roller] and [Chart]
    ''' sections. GraphStyle grows as graph sections are found.
    ''' </summary>
    Public ChartData As RoChart.RoChart.tsChartStyle
    Public ShowBackgroundImage As Boolean
    Public ShowHeader As Boolean
    Public ShowToolbar As Boolean
    Public SelectedTab As Integer
    ''' <summary>
    ''' Read from the Act_Energy key of the [Chart] section through Val, so a value that is not
    ''' numeric becomes 0 instead of raising an error.
    ''' </summary>
    Public ActEnergy As Single
End Structure


''' <summary>
''' Class for handling data from and to .ini file
''' </summary>
Public Class IniFile

    ''' <summary>
    ''' Has no closing bracket because the two-digit graph index follows it in the header, as in
    ''' [Graph05]. The leading bracket keeps [SelectedGraph] from matching.
    ''' </summary>
    Const TitleGraph As String = "[Graph"
    Const TitleSelectedGraph As String = "[SelectedGraph]"
    Const TitleRectangle As String = "[Rectangle]"
    Const TitleRoller As String = "[Roller]"
    Const TitleChart As String = "[Chart]"

    Const KeyColor As String = "Color"
    Const KeyLineStyle As String = "LineStyle"
    Const KeyThickness As String = "Thickness"
    Const KeySymbol As String = "Symbol"

    Const KeyShowLegend As String = "ShowLegend"
    Const KeyShowHeader As String = "ShowHeader"
    Const KeyShowToolbar As String = "ShowToolbar"

    Const KeyShowHorizontalGrid As String = "ShowHorizontalGrid"
    Const KeyShowVerticalGrid As String = "ShowVerticalGrid"
    Const KeyChartBackgroundColor As String = "ChartBackgroundColor"
    Const KeyPlotAreaBackgroundColor As String = "PlotAreaBackgroundColor"

    Const KeyGridColor As String = "GridColor"
    Const KeyGridAlign As String = "GridAlign"
    Const KeySelectedTab As String = "SelectedTab"

    Const KeyShowY2Axis As String = "ShowY2Axis"
    Const KeyXAxisDescription As String = "XAxisDescription"
    Const KeyZoomFactor As String = "ZoomFactor"
    Const KeyScrollFactor As String = "ScrollFactor"
    Const KeyDataReduction As String = "DataReduction"

    Const KeyShowBackgroundImage As String = "ShowBackgroundImage"

    Const KeyManualScale As String = "ManualScale"
    Const KeyY1Min As String = "Y1Min"
    Const KeyY1Max As String = "Y1Max"
    Const KeyY2Min As String = "Y2Min"
    Const KeyY2Max As String = "Y2Max"

    Public Shared Languagefile As String
    Public Shared StrViewData As strChartIniData

    ''' <summary>
    ''' Open ini file and read data.
    ''' </summary>
    Shared Sub ReadIniFile()
        Dim StrReader As System.IO.StreamReader
        Dim StringBuffer As String
        Dim i As Integer
        Dim Splitter() As String

        ' The file must be in the program's startup folder, and the Else branch throws when it is
        ' missing. No exception raised while parsing is caught here either, so a bad value such as
        ' a non-numeric Color ends ReadIniFile with that exception.
        If System.IO.File.Exists(Application.StartupPath & "\SW21.ini") Then
            StrReader = New System.IO.StreamReader(Application.StartupPath & "\SW21.ini", System.Text.Encoding.Default)
            ' Each pass reads one line and tests it against every header. A matching block reads
            ' its whole section, including the closing blank line, so the next header is picked up
            ' by the next pass.
            Do
                StringBuffer = StrReader.ReadLine
                ' In Visual Basic a Nothing string compares equal to an empty string. This
                ' assignment therefore turns a Nothing returned at end of stream into an empty
                ' string, which keeps the IndexOf calls below from failing.
                If StringBuffer = "" Then StringBuffer = ""
                'Read Graph properties
                For i = 0 To 23
                    ' The header must contain [Graph and the index written with two digits
                    ' somewhere after the start. For [Graph05], i = 5 matches because 05 is found
                    ' at position 6. Once the block has read the section, later values of i no
                    ' longer match.
                    If StringBuffer.IndexOf(TitleGraph) >= 0 And StringBuffer.IndexOf(Format(i, "00")) > 0 Then
                        ' Resizing to index i keeps the entries already read, so [Graph05] leaves
                        ' GraphStyle with six entries, 0 to 5.
                        ReDim Preserve StrViewData.ChartData.GraphStyle(i)
                        ' Each line must have the form Key=Value with no spaces around the key,
                        ' because keys are compared exactly. The section must end with a blank
                        ' line. Without it, the next header is read as an unknown key, and that
                        ' section's Color, LineStyle and Thickness lines are applied to this
                        ' graph.
                        Do
                            StringBuffer = StrReader.ReadLine
                            Splitter = StringBuffer.Split(CChar("="))
                            If Splitter(0).CompareTo(KeyColor) = 0 Then
                                ' The value is a signed 32-bit ARGB integer as produced by
                                ' Color.ToArgb. For example, -16777216 gives opaque black.
                                StrViewData.ChartData.GraphStyle(i).Color = Color.FromArgb(CInt(Splitter(1)))
                            End If
                            If Splitter(0).CompareTo(KeyLineStyle) = 0 Then
                                ' For graphs, the LineStyle number is cast to the C1Chart line
                                ' pattern enumeration. The selected, rectangle and roller sections
                                ' cast the same key to DashStyle instead, where 0 means Solid and
                                ' 1 Dash.
                                StrViewData.ChartData.GraphStyle(i).LineStyle = CType(CInt(Splitter(1)), C1.Win.C1Chart.LinePatternEnum)
                            End If
                            If Splitter(0).CompareTo(KeyThickness) = 0 Then
                                StrViewData.ChartData.GraphStyle(i).Thickness = CInt(Splitter(1))
                            End If
                            If Splitter(0).CompareTo(KeySymbol) = 0 Then
                                StrViewData.ChartData.GraphStyle(i).Symbol = CType(CInt(Splitter(1)), C1.Win.C1Chart.SymbolShapeEnum)
                            End If
                        Loop Until (StrReader.Peek = -1 Or StringBuffer.Trim = "")
                    End If
                Next i

                'Read selected graphstyle
                If StringBuffer.IndexOf(TitleSelectedGraph) >= 0 Then
                    ' The selected, rectangle and roller sections follow the same pattern as a
                    ' graph section. Each fills the Color, Style and Width of its own style field
                    ' and has no Symbol key.
                    Do
                        StringBuffer = StrReader.ReadLine
                        Splitter = StringBuffer.Split(CChar("="))
                        If Splitter(0).CompareTo(KeyColor) = 0 Then
                            StrViewData.ChartData.SelectedStyle.Color = Color.FromArgb(CInt(Splitter(1)))
                        End If
                        If Splitter(0).CompareTo(KeyLineStyle) = 0 Then
                            StrViewData.ChartData.SelectedStyle.Style = CType(CInt(Splitter(1)), System.Drawing.Drawing2D.DashStyle)
                        End If
                        If Splitter(0).CompareTo(KeyThickness) = 0 Then
                            StrViewData.ChartData.SelectedStyle.Width = CInt(Splitter(1))
                        End If
                    Loop Until (StrReader.Peek = -1 Or StringBuffer.Trim = "")

                End If

                'Read rectangle style
                If StringBuffer.IndexOf(TitleRectangle) >= 0 Then
                    Do
                        StringBuffer = StrReader.ReadLine
                        Splitter = StringBuffer.Split(CChar("="))
                        If Splitter(0).CompareTo(KeyColor) = 0 Then
                            StrViewData.ChartData.RectangleStyle.Color = Color.FromArgb(CInt(Splitter(1)))
                        End If
                        If Splitter(0).CompareTo(KeyLineStyle) = 0 Then
                            StrViewData.ChartData.RectangleStyle.Style = CType(CInt(Splitter(1)), System.Drawing.Drawing2D.DashStyle)
                        End If
                        If Splitter(0).CompareTo(KeyThickness) = 0 Then
                            StrViewData.ChartData.RectangleStyle.Width = CInt(Splitter(1))
                        End If
                    Loop Until (StrReader.Peek = -1 Or StringBuffer.Trim = "")

                End If

                'Read roller style
                If StringBuffer.IndexOf(TitleRoller) >= 0 Then
                    Do
                        StringBuffer = StrReader.ReadLine
                        Splitter = StringBuffer.Split(CChar("="))
                        If Splitter(0).CompareTo(KeyColor) = 0 Then
                            StrViewData.ChartData.RollerStyle.Color = Color.FromArgb(CInt(Splitter(1)))
                        End If
                        If Splitter(0).CompareTo(KeyLineStyle) = 0 Then
                            StrViewData.ChartData.RollerStyle.Style = CType(CInt(Splitter(1)), System.Drawing.Drawing2D.DashStyle)
                        End If
                        If Splitter(0).CompareTo(KeyThickness) = 0 Then
                            StrViewData.ChartData.RollerStyle.Width = CInt(Splitter(1))
                        End If
                    Loop Until (StrReader.Peek = -1 Or StringBuffer.Trim = "")

                End If

                'Read ChartOptions
                If StringBuffer.IndexOf(TitleChart) >= 0 Then
                    ' Keys in the [Chart] block may appear in any order, and unknown keys are
                    ' ignored, since every line is checked against all known keys.
                    Do
                        StringBuffer = StrReader.ReadLine
                        Splitter = StringBuffer.Split(CChar("="))

                        If Splitter(0).CompareTo(KeyShowBackgroundImage) = 0 Then
                            ' CBool accepts True or False in any letter case, and numbers, where
                            ' any value other than 0 gives True. Other text throws.
                            StrViewData.ShowBackgroundImage = CBool(Splitter(1))
                        End If

                        If Splitter(0).CompareTo(KeyChartBackgroundColor) = 0 Then
                            StrViewData.ChartData.ChartBackgroundColor = Color.FromArgb(CInt(Splitter(1)))
                        End If
                        If Splitter(0).CompareTo(KeyPlotAreaBackgroundColor) = 0 Then
                            StrViewData.ChartData.PlotAreaBackgroundColor = Color.FromArgb(CInt(Splitter(1)))
                        End If
                        If Splitter(0).CompareTo(KeyGridColor) = 0 Then
                            StrViewData.ChartData.GridColor = Color.FromArgb(CInt(Splitter(1)))
                        End If


                        If Splitter(0).CompareTo(KeyShowVerticalGrid) = 0 Then
                            StrViewData.ChartData.ShowVerticalGrid = CBool(Splitter(1))
                        End If
                        If Splitter(0).CompareTo(KeyShowHorizontalGrid) = 0 Then
                            StrViewData.ChartData.ShowHorizontalGrid = CBool(Splitter(1))
                        End If

                        If Splitter(0).CompareTo(KeyShowLegend) = 0 Then
                            StrViewData.ChartData.ShowLegend = CType(CInt(Splitter(1)), RoChart.RoChart.eLegend)
                        End If
                        If Splitter(0).CompareTo(KeyShowHeader) = 0 Then
                            StrViewData.ShowHeader = CBool(Splitter(1))
                        End If
                        If Splitter(0).CompareTo(KeyShowToolbar) = 0 Then
                            StrViewData.ShowToolbar = CBool(Splitter(1))
                        End If

                        If Splitter(0).CompareTo(KeyGridAlign) = 0 Then
                            StrViewData.ChartData.GridAlign = CInt(Splitter(1))
                        End If

                        If Splitter(0).CompareTo(KeySelectedTab) = 0 Then
                            StrViewData.SelectedTab = CInt(Splitter(1))
                        End If

                        If Splitter(0).CompareTo(KeyShowY2Axis) = 0 Then
                            StrViewData.ChartData.UseY2Axis = CBool(Splitter(1))
                        End If
                        If Splitter(0).CompareTo(KeyXAxisDescription) = 0 Then
                            StrViewData.ChartData.XAxisDescription = CType(CInt(Splitter(1)), RoChart.RoChart.eXAxisDescription)
                        End If
                        If Splitter(0).CompareTo(KeyZoomFactor) = 0 Then
                            ' Val reads the leading number with a period as the decimal separator
                            ' and returns 0 for text that does not start with a number. A
                            ' ZoomFactor of 150 therefore becomes 1.5, and a bad value becomes 0
                            ' rather than an exception.
                            StrViewData.ChartData.ZoomFactor = CSng(Val(Splitter(1)) / 100)
                        End If
                        If Splitter(0).CompareTo(KeyScrollFactor) = 0 Then
                            StrViewData.ChartData.ScrollFactor = CSng(Val(Splitter(1)) / 100)
                        End If
                        If Splitter(0).CompareTo(KeyDataReduction) = 0 Then
                            StrViewData.ChartData.DataReduction = CBool(Splitter(1))
                        End If

                        If Splitter(0).CompareTo(KeyManualScale) = 0 Then
                            StrViewData.ChartData.ManualScale = CBool(Splitter(1))
                        End If
                        If Splitter(0).CompareTo(KeyY1Min) = 0 Then
                            ' Val stops at the first character it cannot read, so 12.5 gives 12.5
                            ' while 12,5 gives 12.
                            StrViewData.ChartData.Y1Min = CSng(Val(Splitter(1)))
                        End If
                        If Splitter(0).CompareTo(KeyY1Max) = 0 Then
                            StrViewData.ChartData.Y1Max = CSng(Val(Splitter(1)))
                        End If
                        If Splitter(0).CompareTo(KeyY2Min) = 0 Then
                            StrViewData.ChartData.Y2Min = CSng(Val(Splitter(1)))
                        End If
                        If Splitter(0).CompareTo(KeyY2Max) = 0 Then
                            StrViewData.ChartData.Y2Max = CSng(Val(Splitter(1)))
                        End If
                        If Splitter(0).CompareTo("Act_Energy") = 0 Then
                            StrViewData.ActEnergy = CSng(Val(Splitter(1)))
                        End If
                    Loop Until (StrReader.Peek = -1 Or StringBuffer.Trim = "")

                End If


            Loop Until StrReader.Peek = -1 Or StringBuffer.IndexOf("[END]") >= 0
            ' Reached only when the loop ends at end of file or at a line containing [END].
            ' Anything after [END] is not read.
            StrReader.Close()

        Else
            'If ini file not found --> No Exception Handling is active 
            Throw New ApplicationException("Inifile ""SW21.ini"" not found")
        End If
    End Sub


End Class
