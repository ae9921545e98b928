Imports System.Collections.Generic
Imports System.Linq

''' <summary>
''' Builds analysis data the way the menu and AnalDat6 do: the structure file, the mass matrix from
''' BarsVRCal3a (its save question answered No), then one excitation, written by DfileOutU.
''' </summary>
Friend Module Analysis
    ' Force in X at node 2; for KAnal 0 a table of NvibTime + 1 rows (0, 10, 0 unless given), for
    ' KAnal 1 amplitude 10 at 2 Hz.
    Public Function MakeData(ByVal dir As String, ByVal kind As Integer, Optional ByVal struct As String = "frame.dat", Optional ByVal table As Single() = Nothing) As String
        Dim dataFile = Path.Combine(dir, Path.GetFileNameWithoutExtension(struct) & kind & "VR.dat")
        Run(Sub()
                Fbars = Path.Combine(dir, struct)
                Dfile2InputU(Fbars)
                ReDim RouMat(Nmat)
                For i = 1 To Nmat : RouMat(i) = 7.85 : Next
                Kboundfree = 0
                Answers.Enqueue("No")
                Dim cal As New BarsVRCal3a
                cal.Show()
                KindVEqua = 1 : KindDamp = 0 : CoeffM = 0.1 : CoeffK = 0.001 : Ndamp = 0
                KAnal = kind : KindLvib = 0
                NPvib = 1 : NLvib = 1
                ReDim KPvib(1), JLoadVib(1, 3)
                KPvib(1) = 2 : JLoadVib(1, 1) = 1
                If kind = 0 Then
                    NvibTime = 2
                    ReDim FLvibTime(2, 1)
                    table = If(table, {0, 10, 0})
                    For i = 0 To 2 : FLvibTime(i, 1) = table(i) : Next
                Else
                    FreqLVib = 2
                    ReDim DataFreq(1, 2)
                    DataFreq(1, 1) = 10
                End If
                DfileOutU(dataFile)
            End Sub)
        Return dataFile
    End Function

    ' Runs the menu's calculation of dataFile into dataFile's name & ".rep", the
    ' excitation table's step being excitationStep times the time step (the menu's default is 1),
    ' the output every outputStep steps, with static loads when asked.
    Public Function Calculate(ByVal dataFile As String, Optional ByVal excitationStep As String = "50", Optional ByVal outputStep As String = "10", Optional ByVal staticLoads As Boolean = False) As String
        Dim resultFile = Path.ChangeExtension(dataFile, ".rep")
        Run(Sub()
                Dim menu As New BarsVRMenu
                menu.Show()
                menu.TextBox2.Text = dataFile
                menu.TextBox5.Text = excitationStep
                menu.TextBox6.Text = outputStep
                menu.CheckBox1.Checked = staticLoads
                SavePath = resultFile
                menu.Button6.PerformClick()
            End Sub)
        Return resultFile
    End Function

    ' The value rows of every output step that follow a block marker, split at the commas.
    Public Function Rows(ByVal resultFile As String, ByVal marker As String, ByVal count As Integer) As List(Of String())
        Dim lines = File.ReadAllLines(resultFile)
        Dim res As New List(Of String())
        For i = 0 To lines.Length - 1
            If lines(i) = marker Then
                For j = i + 2 To i + 1 + count
                    res.Add(lines(j).Split(","c))
                Next
            End If
        Next
        Return res
    End Function

    ' Field 1 of the summary line that starts with label.
    Public Function Summary(ByVal resultFile As String, ByVal label As String) As String()
        Return File.ReadAllLines(resultFile).First(Function(l) l.StartsWith(label & ",")).Split(","c)
    End Function
End Module
