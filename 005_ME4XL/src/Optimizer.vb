' Adjusts a set of worksheet input cells by steepest descent so that a target cell is maximized,
' minimized or driven towards a target value, while keeping constraint cells within bounds.
' RunAnalysis or the caller fills InputCells and Constraints, SetTargetCell picks the target, and
' then RunOptimization is called. RunOptimization writes trial values into the sheet and reads the
' result back through ObjectiveFunction, which returns one number to minimize with weighted
' penalties for broken constraints. JumpBy moves every input along the estimated gradient and
' calls CheckConstraints to clamp the inputs first. The arrays, the gradients and the jump sizes
' are shared fields that these methods read and overwrite in turn.
Imports Microsoft.Office.Interop

Public Class Optimizer
    ''' <summary>
    ''' Used only by RunAnalysis, to show Excel's range-picking input box.
    ''' </summary>
    Public Application As Microsoft.Office.Interop.Excel.Application
    Public numIC As Integer
    ''' <summary>
    ''' Indexed from 1 to numIC, because ReDim x(n) creates slots 0..n and slot 0 is left empty.
    ''' </summary>
    Public InputCells() As TInputCell
    Public TargetCell As TTargetCell
    Public numCon As Integer
    ''' <summary>
    ''' Indexed from 1 to numCon in the same way as InputCells.
    ''' </summary>
    Public Constraints() As TConstraint
    ''' <summary>
    ''' Step length along the gradient, kept between main-loop passes so that each line search
    ''' starts from the previous best jump.
    ''' </summary>
    Public jump As Double
    ''' <summary>
    ''' Best jump and comparison jump of the line search, and every branch keeps Jc equal to 2 * Jb.
    ''' </summary>
    Public Jb As Double
    Public Jc As Double
    ''' <summary>
    ''' Sized to numIC + 1 at the start of RunOptimization and used only by its random-search stage.
    ''' </summary>
    Public Perturb() As Boolean
    Public Noise() As Double

    ''' <summary>
    ''' Forward-difference step added to each input when its partial derivative is estimated.
    ''' </summary>
    Public Const GradientStep As Double = 0.01
    ''' <summary>
    ''' Shared threshold for the smallest jump, the smallest input change and the smallest objective
    ''' change that still count as progress.
    ''' </summary>
    Public Const Tolerance As Double = 0.000001
    ''' <summary>
    ''' Slack allowed around a boundary before ObjectiveFunction counts a constraint as violated.
    ''' </summary>
    Public Const TolerCons As Double = 0.01
    Public Const TolerSimu As Double = 0.0001


    ''' <summary>
    ''' CurrentValue is the last accepted input value, and TrialValue is the value that the latest
    ''' jump or clamp proposed.
    ''' </summary>
    Public Class TInputCell
        Public Row As Integer
        Public Col As Integer
        Public StartingValue As Double
        Public CurrentValue As Double
        Public TrialValue As Double
        Public Gradient As Double
        ''' <summary>
        ''' Late-bound worksheet holding the cell. Row and Col are 1-based sheet coordinates for
        ''' wks.Cells.
        ''' </summary>
        Public wks
    End Class

    Public Class TTargetCell
        Public Row As Integer
        Public Col As Integer
        Public Type As TargetCellType
        ''' <summary>
        ''' Holds the penalized value from ObjectiveFunction, not the raw cell value.
        ''' </summary>
        Public CurrentValue As Double
        Public TargetValue As Double
        Public wks
    End Class

    Public Class TConstraint
        Public Row As Integer
        Public Col As Integer
        Public Type As ConstraintType
        Public BoundaryValue As Double
        ''' <summary>
        ''' Multiplies the squared distance from the boundary in the penalty. RunOptimization can
        ''' reset it to 1e-8 and raises it 1.2 times on each pass where it was violated.
        ''' </summary>
        Public Weight As Double
        Public Violated As Boolean
        ''' <summary>
        ''' Index into InputCells of the input at the same row and column, or 0 when the constraint
        ''' cell is not an input.
        ''' </summary>
        Public InputCell As Integer
        Public wks
    End Class

    ''' <summary>
    ''' Returns a value where lower is always better: the cell value negated for Maximize, squared
    ''' distance for Target, unchanged for Minimize, plus a weighted penalty for each violated
    ''' constraint.
    ''' </summary>
    Private Function ObjectiveFunction() As Double
        '*************************************************************
        ' ObjectiveFunction provides a value of the modified    *
        ' Objective Function                                    *
        '************************************************************************
        Dim fo As Double
        Dim gx As Double
        Try
            Dim tCon As Double
            Dim i As Integer

            Dim explicitTypeIdentified As Boolean
            explicitTypeIdentified = False

            ' Only Decimal, Double or Single cell values are accepted as numbers, and anything
            ' else gets the large fallback below.
            Select Case TargetCell.wks.Cells(TargetCell.Row, TargetCell.Col).Value.GetType()
                Case GetType(Decimal)
                    explicitTypeIdentified = True
                Case GetType(Double)
                    explicitTypeIdentified = True
                Case GetType(Single)
                    explicitTypeIdentified = True
                Case Else
                    ' Unsupported type on target cell
            End Select
            If explicitTypeIdentified = True Then
                fo = CType(TargetCell.wks.Cells(TargetCell.Row, TargetCell.Col).Value, Double)
            Else
                ' With the sign flipped here and again below for Maximize, an unusable cell always
                ' ends up as a large positive value, so a minimizer moves away from it.
                fo = 7.9228162514264338E+28
                If TargetCell.Type = ME4XL.TargetCellType.Maximize Then fo = -fo
            End If

            ' If is maximization of target cell, invert sign
            If TargetCell.Type = ME4XL.TargetCellType.Maximize Then
                fo = -fo
            Else
                If TargetCell.Type = ME4XL.TargetCellType.Target Then
                    ' For example, a cell value of 12 with TargetValue 10 gives (12 - 10)^2 = 4.
                    fo = (fo - TargetCell.TargetValue) ^ 2
                End If
            End If

            ' Check constraints
            For i = 1 To numCon
                ' Smaller and Greater constraints on input cells are skipped here, because
                ' CheckConstraints clamps those inputs directly. Equal constraints and constraints
                ' on non-input cells are penalized.
                If Constraints(i).Type = ME4XL.ConstraintType.Equal Or Constraints(i).InputCell = 0 Then
                    tCon = Constraints(i).wks.Cells(Constraints(i).Row, Constraints(i).Col).Value


                    ' With boundary 10 and TolerCons 0.01, a Smaller constraint reading 10.005
                    ' passes and one reading 10.02 counts as violated.
                    If (Constraints(i).Type = ME4XL.ConstraintType.Smaller And (tCon > Constraints(i).BoundaryValue + TolerCons)) Or (Constraints(i).Type = ME4XL.ConstraintType.Equal And (Math.Abs(tCon - Constraints(i).BoundaryValue) > TolerCons)) Or (Constraints(i).Type = ME4XL.ConstraintType.Greater And (tCon < Constraints(i).BoundaryValue - TolerCons)) Then
                        ' With Weight 1e-8, a value of 10.5 against a boundary of 10 adds 1e-8 *
                        ' 0.25. The Violated flag lets RunOptimization raise the weight later.
                        fo = fo + Constraints(i).Weight * ((tCon - Constraints(i).BoundaryValue) ^ 2)
                        Constraints(i).Violated = True
                    End If
                End If
            Next i

            gx = fo
        Catch ex As Exception
            ' If reading a cell or converting its value throws, the message is traced and fo is
            ' returned as it stood when the exception occurred.
            Trace.WriteLine("KBRANDT Exception: " & ex.Message)
            GoTo ExitHere
        End Try
        Return gx
ExitHere:
        Return fo
    End Function

    ''' <summary>
    ''' Clamps each TrialValue to the constraints attached to its input: a Smaller bound caps it, a
    ''' Greater bound floors it and an Equal bound replaces it.
    ''' </summary>
    Private Sub CheckConstraints()
        '*************************************************************************
        ' This subroutine checks the trial inputs are within bonds designed     *
        ' by the model maker.  If any trial input violates a constraint, it is  *
        '   reset to a value compatible                                         *
        '************************************************************************
        Dim i As Integer
        Dim j As Integer

        For i = 1 To numIC
            For j = 1 To numCon
                ' Constraints are applied in index order, so a later constraint on the same input
                ' can override an earlier clamp.
                If Constraints(j).InputCell = i Then
                    If Constraints(j).Type = ME4XL.ConstraintType.Smaller Then
                        If InputCells(i).TrialValue > Constraints(j).BoundaryValue Then
                            InputCells(i).TrialValue = Constraints(j).BoundaryValue
                        End If
                    End If
                    If Constraints(j).Type = ME4XL.ConstraintType.Equal Then
                        If InputCells(i).TrialValue <> Constraints(j).BoundaryValue Then
                            InputCells(i).TrialValue = Constraints(j).BoundaryValue
                        End If
                    End If
                    If Constraints(j).Type = ME4XL.ConstraintType.Greater Then
                        If InputCells(i).TrialValue < Constraints(j).BoundaryValue Then
                            InputCells(i).TrialValue = Constraints(j).BoundaryValue
                        End If
                    End If
                End If
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Leaves CurrentValue unchanged. The clamped TrialValue stays set, so RunOptimization can
    ''' accept it after the final jump.
    ''' </summary>
    Private Function JumpBy(ByVal AJump As Double) As Double
        '*************************************************************************
        ' This function jumps the model a specified distance along its gradient *
        ' from its current position. It then checks any constraints and         *
        ' evaluates the function at that new location                           *
        '************************************************************************
        Dim i As Integer
        Dim f_Val As Double

        For i = 1 To numIC
            ' Steps downhill: with current value 5, gradient 2 and a jump of 0.5, the trial value
            ' is 4.
            InputCells(i).TrialValue = InputCells(i).CurrentValue - AJump * InputCells(i).Gradient
        Next i
        ' Clamping happens before the values are written, so the sheet never sees an input outside
        ' its bounds.
        CheckConstraints()
        For i = 1 To numIC
            InputCells(i).wks.Cells(InputCells(i).Row, InputCells(i).Col).Value = InputCells(i).TrialValue
        Next i

        f_Val = ObjectiveFunction()
        Return f_Val

    End Function

    ''' <summary>
    ''' Asks the user for input cells and turns every chosen cell into both an input and a
    ''' constraint on itself.
    ''' </summary>
    Public Sub RunAnalysis()
        Dim cn As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim sRow As Integer
        Dim sCol As Integer
        Dim rowCnt As Integer
        Dim oRet As Excel.Range
        Dim o0 As Object = True
        Dim o1 As Object = False

        ' Type 8 makes Excel's InputBox return a Range, which can hold several separate areas.
        oRet = Application.InputBox("Select input cells", "Test", , , , , , 8)
        Trace.WriteLine(oRet.Areas.Count & " areas selected")
        Trace.Flush()
        rowCnt = 0
        For i = 1 To oRet.Areas.Count
            Dim oArea As Excel.Range
            oArea = oRet.Areas.Item(i)
            Trace.WriteLine(oArea.Address(, , Excel.XlReferenceStyle.xlR1C1))
            ' The True arguments request an absolute R1C1 address that includes the workbook and
            ' sheet, for tracing.
            Trace.WriteLine(oArea.Address(o0, o0, Excel.XlReferenceStyle.xlR1C1, o0))
            Trace.WriteLine(" is " & oArea.Rows.Count & "x" & oArea.Columns.Count)
            rowCnt = rowCnt + oArea.Rows.Count * oArea.Columns.Count
            Trace.Flush()
        Next
        ' Total cell count over all areas, so that every cell gets one slot from index 1 up.
        ReDim InputCells(rowCnt)
        numIC = rowCnt
        rowCnt = 1
        For i = 1 To oRet.Areas.Count
            Dim oArea As Excel.Range
            oArea = oRet.Areas.Item(i)
            cn = oArea.Address(, , Excel.XlReferenceStyle.xlR1C1)
            ' An area address such as R3C2:R5C4 is cut to R3C2, giving top-left row 3 and column
            ' 2, which are converted implicitly to Integer.
            If cn.IndexOf(":") > 0 Then cn = cn.Substring(0, cn.IndexOf(":"))
            sRow = cn.Substring(1, cn.IndexOf("C") - 1)
            sCol = cn.Substring(cn.IndexOf("C") + 1)
            ' Cells are numbered row by row inside each area, and the areas follow each other in
            ' selection order.
            For j = 0 To oArea.Rows.Count - 1
                For k = 0 To oArea.Columns.Count - 1
                    InputCells(rowCnt) = New TInputCell
                    InputCells(rowCnt).wks = oArea.Worksheet
                    InputCells(rowCnt).Row = sRow + j
                    InputCells(rowCnt).Col = sCol + k
                    rowCnt = rowCnt + 1
                Next
            Next
        Next

        ' Get constraints
        rowCnt = 0
        ' First way, from user selected cells
        For i = 1 To oRet.Areas.Count
            Dim oArea As Excel.Range
            oArea = oRet.Areas.Item(i)
            Trace.WriteLine(oArea.Address(, , Excel.XlReferenceStyle.xlR1C1))
            Trace.WriteLine(oArea.Address(o0, o0, Excel.XlReferenceStyle.xlR1C1, o0))
            Trace.WriteLine(" is " & oArea.Rows.Count & "x" & oArea.Columns.Count)
            rowCnt = rowCnt + oArea.Rows.Count * oArea.Columns.Count
            Trace.Flush()
        Next
        ' Constraints are built from the same selected cells, so each one sits on an input and is
        ' matched to it in RunOptimization.
        ReDim Constraints(rowCnt)
        numCon = rowCnt
        rowCnt = 1
        For i = 1 To oRet.Areas.Count
            Dim oArea As Excel.Range
            oArea = oRet.Areas.Item(i)
            cn = oArea.Address(, , Excel.XlReferenceStyle.xlR1C1)
            If cn.IndexOf(":") > 0 Then cn = cn.Substring(0, cn.IndexOf(":"))
            sRow = cn.Substring(1, cn.IndexOf("C") - 1)
            sCol = cn.Substring(cn.IndexOf("C") + 1)
            For j = 0 To oArea.Rows.Count - 1
                For k = 0 To oArea.Columns.Count - 1
                    Constraints(rowCnt) = New TConstraint
                    Constraints(rowCnt).wks = oArea.Worksheet
                    Constraints(rowCnt).Row = sRow + j
                    Constraints(rowCnt).Col = sCol + k
                    ' Every cell but the last gets a lower bound of 0, and the last gets an upper
                    ' bound of 20000. With three cells, 1 and 2 are Greater 0 and 3 is Smaller
                    ' 20000.
                    If rowCnt < Constraints.GetUpperBound(0) Then
                        Constraints(rowCnt).Type = ME4XL.ConstraintType.Greater
                        Constraints(rowCnt).BoundaryValue = 0
                    Else
                        Constraints(rowCnt).Type = ME4XL.ConstraintType.Smaller
                        Constraints(rowCnt).BoundaryValue = 20000
                    End If
                    rowCnt = rowCnt + 1
                Next
            Next
        Next
    End Sub


    ''' <summary>
    ''' Expects a single-cell range, whose absolute R1C1 address has the form RrowCcol, and selects
    ''' maximization by default.
    ''' </summary>
    Public Sub SetTargetCell(ByVal rng)
        Dim cn As String
        TargetCell = New TTargetCell
        TargetCell.wks = rng.Worksheet
        cn = rng.Address(, , Excel.XlReferenceStyle.xlR1C1)
        TargetCell.Row = cn.Substring(1, cn.IndexOf("C") - 1)
        TargetCell.Col = CInt(cn.Substring(cn.IndexOf("C") + 1))
        TargetCell.Type = TargetCellType.Maximize
    End Sub

    ''' <summary>
    ''' Runs with automatic initialization: constraint weights are reset and starting points are
    ''' searched.
    ''' </summary>
    Public Sub RunOptimization()
        RunOptimization(True)
    End Sub

    ''' <summary>
    ''' When autoInit is False, the existing weights and the current sheet values are kept as the
    ''' starting point.
    ''' </summary>
    Public Sub RunOptimization(ByVal autoInit As Boolean)
        Trace.WriteLine("        ] Starting Optimization")
        Trace.Flush()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim newFo As Double
        Dim oldFo As Double
        Dim XMag As Double
        Dim TFunc As Double
        Dim sfunc As Double
        Dim bounds As Double
        Dim Ya As Double
        Dim Yc As Double
        Dim B As Double
        Dim C As Double


        ' Perturb and Noise are sized to match InputCells.
        ReDim Perturb(numIC)
        ReDim Noise(numIC)

        Trace.WriteLine("        ] Matching Constraints to Inputs ")
        Trace.Flush()
        For i = 1 To numCon
            If autoInit Then
                Constraints(i).Weight = 0.00000001
            End If
            Constraints(i).InputCell = 0
            For k = 1 To numIC
                ' Matching compares row and column only. If several inputs match, the last one
                ' wins.
                If Constraints(i).Row = InputCells(k).Row And Constraints(i).Col = InputCells(k).Col Then
                    Constraints(i).InputCell = k
                End If
            Next k
        Next i
        For i = 1 To numIC
            With InputCells(i)
                InputCells(i).StartingValue = InputCells(i).wks.Cells(InputCells(i).Row, InputCells(i).Col).Value
                InputCells(i).CurrentValue = InputCells(i).StartingValue
            End With
        Next i

        ' Evaluated here so that any constraint penalties are counted once before the starting
        ' search.
        TargetCell.CurrentValue = ObjectiveFunction()

        If autoInit Then
            Trace.WriteLine("        ] Finding starting points")
            Trace.Flush()
            ' Find the starting points

            Dim pt As Boolean

            pt = False
            For i = 1 To numIC
                Dim M0 As Double
                Dim M As Double
                ' Each input starts high: the larger of 1e9 and 20 times its value, unless a
                ' Smaller or Equal bound overrides it.
                M0 = 1000000000
                M = InputCells(i).wks.Cells(InputCells(i).Row, InputCells(i).Col).Value * 20

                M0 = Math.Max(M0, M)

                For k = 1 To numCon
                    ' The last Smaller or Equal bound among unattached constraints overrides the
                    ' start value of every input.
                    If Constraints(k).InputCell = 0 And Constraints(k).Type <> ME4XL.ConstraintType.Greater Then
                        M0 = Constraints(k).BoundaryValue
                    End If
                Next k
                For k = 1 To numCon
                    ' A Smaller or Equal bound on this input wins over the values above. For
                    ' example, the Smaller 20000 from RunAnalysis starts that input at 20000.
                    If Constraints(k).InputCell = i And Constraints(k).Type <> ME4XL.ConstraintType.Greater Then
                        M0 = Constraints(k).BoundaryValue
                    End If
                Next k
                InputCells(i).wks.Cells(InputCells(i).Row, InputCells(i).Col).Value = M0
            Next i
            For i = 1 To numIC
                pt = False
                ' Get delta for inputs
                bounds = 0
                For k = 1 To numCon
                    ' Lower limit for the descent: the last Greater or Equal bound on this input,
                    ' or 0 if it has none.
                    If Constraints(k).InputCell = i And Constraints(k).Type <> ME4XL.ConstraintType.Smaller Then
                        bounds = Constraints(k).BoundaryValue
                    End If
                Next k
                Dim s As Double
                sfunc = ObjectiveFunction()
                While Not pt
                    ' Get default change for input i
                    s = InputCells(i).wks.Cells(InputCells(i).Row, InputCells(i).Col).Value * 0.05
                    ' The step is 5% of the current value but never below 1. From 20000 the first
                    ' step is 1000, and below 20 the step stays at 1.
                    If s < 1 Then s = 1
                    'Perturb model slightly to get gradient
                    InputCells(i).wks.Cells(InputCells(i).Row, InputCells(i).Col).Value = InputCells(i).wks.Cells(InputCells(i).Row, InputCells(i).Col).Value - s

                    ' Reaching the lower limit pins the input there and ends its descent.
                    If (InputCells(i).wks.Cells(InputCells(i).Row, InputCells(i).Col).Value <= bounds) Then
                        InputCells(i).wks.Cells(InputCells(i).Row, InputCells(i).Col).Value = bounds
                        pt = True
                        newFo = ObjectiveFunction()
                    Else
                        newFo = ObjectiveFunction()
                        ' A worse result undoes the last step and stops, leaving the input at the
                        ' best value found on its way down.
                        If newFo > sfunc Then
                            InputCells(i).wks.Cells(InputCells(i).Row, InputCells(i).Col).Value = InputCells(i).wks.Cells(InputCells(i).Row, InputCells(i).Col).Value + s
                            pt = True
                        Else
                            sfunc = newFo
                        End If
                    End If
                End While

            Next i
            For i = 1 To numIC
                InputCells(i).StartingValue = InputCells(i).wks.Cells(InputCells(i).Row, InputCells(i).Col).Value
                InputCells(i).CurrentValue = InputCells(i).StartingValue
            Next i
        Else
            Trace.WriteLine("        ] Using existing starting points")
            Trace.Flush()
        End If


        TargetCell.CurrentValue = ObjectiveFunction()

        jump = 0.01
        Dim inputSignificantlyModified As Boolean
        Dim cont As Boolean
        inputSignificantlyModified = True
        cont = True
        i = 0
        ' At most 2600 outer passes, even if constraint violations keep cont set.
        While cont And i < 2600
            i = i + 1
            Trace.WriteLine("        ] Optimizing Main Loop")
            Trace.Flush()
            For j = 1 To numIC
                InputCells(j).wks.Cells(InputCells(j).Row, InputCells(j).Col).Value = InputCells(j).CurrentValue
            Next j
            TargetCell.CurrentValue = ObjectiveFunction()
            ' Gradient estimates and the acceptance test compare against this value at
            ' CurrentValue.
            oldFo = ObjectiveFunction()

            '  Estimate Gradient
            For j = 1 To numIC
                InputCells(j).wks.Cells(InputCells(j).Row, InputCells(j).Col).Value = _
                        InputCells(j).CurrentValue + GradientStep
                newFo = ObjectiveFunction()
                ' Forward difference: if f goes from 10 to 10.02 over a step of 0.01, the gradient
                ' is 2.
                InputCells(j).Gradient = (newFo - oldFo) / GradientStep
                InputCells(j).wks.Cells(InputCells(j).Row, InputCells(j).Col).Value = InputCells(j).CurrentValue
            Next j

            TFunc = TargetCell.CurrentValue

            '  Perform inexact line search, jumping a distance first, then gradually
            '  adjusting to locate the least point on a quadratic fit of the slope.
            '  Jump1 is the first jump distance.  Jb is the best jump distance overall.
            '  Jc is the comparison jump of Jb.
            '                  Y2
            '       Y1    Yb     Yc       (Y's are values of the objective function)
            '   +----!-----!------!------> JUMPS
            '        0    Jb     Jc
            '
            '      To fit a parabola to these points takes the formula
            '               Y = A * X ^ 2 + B * X + C               (1)
            '
            '  (1) Substitute the three points (X and Y Coordinates) successively
            '         into (1)  and solve the three simultaneous equations for
            '         A, B, and C yielding:

            Jb = jump
            ' Ya is the objective at a jump of 0, which is the current point.
            Ya = TFunc
            XMag = JumpBy(Jb)
            ' A worse first jump is halved to search closer. Otherwise a doubled jump is tried to
            ' bracket the minimum.
            If XMag > Ya Then
                Yc = XMag
                Jc = Jb
                Jb = Jc / 2
                XMag = JumpBy(Jb)
            Else
                Jc = Jb * 2
                Yc = JumpBy(Jc)
            End If
            ' The search ends once the middle value Yb is no worse than both ends, so that a
            ' minimum is bracketed between 0 and Jc.
            Do Until XMag <= Ya And XMag <= Yc

                Trace.WriteLine("        ]     In interior loop. (Ya, Yb, Yc)  ")
                Trace.WriteLine("        ]     = " & Ya & ", " & XMag & ", " & Yc)

                Trace.Flush()
                If XMag > Ya And Yc >= Ya Then
                    Jc = Jb
                    Yc = XMag
                    Jb = Jb / 2.0
                    XMag = JumpBy(Jb)
                    ' The jump has shrunk below Tolerance with no improvement, so this pass ends
                    ' the outer loop unless constraint weights are raised below.
                    If Jb < Tolerance Then
                        cont = False
                        Exit Do
                    End If
                Else
                    ' The far point is still better than the start, so the bracket slides outwards
                    ' and keeps Jc at 2 * Jb.
                    If Yc < Ya Then
                        Jb = Jc
                        XMag = Yc
                        Jc = Jc * 2.0
                        Yc = JumpBy(Jc)
                    Else
                        cont = False
                        Exit Do
                    End If
                End If
            Loop

            Trace.WriteLine("        ]     Resetting constraints ")
            Trace.Flush()
            For j = 1 To numCon
                ' Flags are cleared before the final jumps, so after this only violations seen in
                ' those jumps remain set.
                Constraints(j).Violated = False
            Next j
            ' Save At1 for use in null direction
            TFunc = Ya
            ' These formulas fit Y = C*x^2 + B*x + Ya through x = 0, Jb and 2*Jb. For example,
            ' with Jb 1 and Y values 10, 7 and 8, C = 2, B = -5, and the best jump is 1.25.
            C = (Ya - 2 * XMag + Yc) / (2 * Jb ^ 2)
            B = (4 * XMag - 3 * Ya - Yc) / (2 * Jb)
            ' When C is zero or less, the fit has no minimum, and when B is not negative its
            ' minimum lies at no forward jump (a zero jump would stall every later pass), so the
            ' best bracketed jump is used instead.
            If C > 0 And B < 0 Then
                jump = -B / (2 * C)
            Else
                jump = Jb
            End If
            newFo = JumpBy(jump)
            ' If the fitted jump is worse than the starting point, the bracketed jump Jb is used
            ' instead.
            If newFo > oldFo Then
                jump = Jb
                newFo = JumpBy(jump)
            End If

            ' Determine if there is any input significantly different from our
            ' current model inputs.  Note that if there is, then there is
            ' still room to optimize
            ' In addition, if a constraint has been violated, do more work
            inputSignificantlyModified = False
            For j = 1 To numIC
                ' Only inputs that moved by more than Tolerance take the new TrialValue.
                If ((Math.Abs(InputCells(j).CurrentValue - InputCells(j).TrialValue) > Tolerance)) Then
                    inputSignificantlyModified = True
                    InputCells(j).CurrentValue = InputCells(j).TrialValue
                End If
            Next j
            ' The search stops when no input moved or when the objective changed by less than
            ' Tolerance.
            If (Not inputSignificantlyModified) Or (Math.Abs(newFo - oldFo) < Tolerance) Then
                cont = False
            End If
            ' If constraints were violated, modify weights and repeat
            For j = 1 To numCon
                If (Constraints(j).Violated) Then
                    ' A violated constraint's weight grows 1.2 times (1e-8, then 1.2e-8, then
                    ' 1.44e-8) and forces another pass, even after a stop was decided above.
                    Constraints(j).Weight = Constraints(j).Weight * 1.2
                    cont = True
                End If
            Next j
        End While
        Trace.WriteLine("Counted " & i & " iterations on the outer loop.")

        oldFo = ObjectiveFunction()
        ' The noise amplitude is 5000, or five times the value above 1000. An input at 2000 gets
        ' 10000.
        For j = 1 To numIC
            Noise(j) = 5000
            If InputCells(j).CurrentValue > 1000 Then Noise(j) = InputCells(j).CurrentValue * 5
        Next j
        inputSignificantlyModified = False
        While inputSignificantlyModified
            k = 0
            For j = 1 To numIC
                Perturb(j) = (Rnd() < 0.5)
                If Perturb(j) Then k = k + 1
            Next j
            If k = 0 Then
                For j = 1 To numIC
                    Perturb(j) = True
                Next j
            End If

            For j = 1 To numIC
                If Perturb(j) Then
                    InputCells(j).TrialValue = InputCells(j).CurrentValue - Noise(j) + Rnd() * 2 * Noise(j)
                End If
            Next j
            CheckConstraints()
            For j = 1 To numIC
                InputCells(j).wks.Cells(InputCells(j).Row, InputCells(j).Col).Value = InputCells(j).TrialValue
            Next j

            newFo = ObjectiveFunction()
            If (newFo < oldFo) And (Math.Abs(newFo - oldFo) < Tolerance) Then
                For j = 1 To numIC
                    InputCells(j).CurrentValue = InputCells(j).TrialValue
                    If Perturb(j) Then Noise(j) = Noise(j) / (1 - 0.02)
                Next j
                oldFo = newFo
            Else
                For j = 1 To numIC
                    If Perturb(j) Then Noise(j) = Noise(j) * (1 - 0.02)
                Next j
            End If
            inputSignificantlyModified = False
            For j = 1 To numIC
                If Noise(j) > TolerSimu Then inputSignificantlyModified = True
            Next j
        End While
        ' The sheet is left holding the last trial values, which can differ from CurrentValue by
        ' up to Tolerance.
        For j = 1 To numIC
            InputCells(j).wks.Cells(InputCells(j).Row, InputCells(j).Col).Value = InputCells(j).TrialValue
        Next j
    End Sub

End Class

''' <summary>
''' How Optimizer treats its target cell: Maximize, Minimize, or reach TargetValue.
''' </summary>
Public Enum TargetCellType
    ''' <summary>
    ''' The cell value is negated in ObjectiveFunction, so minimizing the objective maximizes the
    ''' cell.
    ''' </summary>
    Maximize
    ''' <summary>
    ''' The cell value is used unchanged as the objective.
    ''' </summary>
    Minimize
    ''' <summary>
    ''' The objective is the squared distance from TargetValue.
    ''' </summary>
    Target
End Enum

''' <summary>
''' How a constraint cell relates to its BoundaryValue.
''' </summary>
Public Enum ConstraintType
    ''' <summary>
    ''' An upper bound: input cells are clamped to it, and other cells are penalized above
    ''' BoundaryValue + TolerCons.
    ''' </summary>
    Smaller
    ''' <summary>
    ''' Input cells are forced to BoundaryValue and are also penalized when they differ from it by
    ''' more than TolerCons.
    ''' </summary>
    Equal
    ''' <summary>
    ''' A lower bound: input cells are raised to it, and other cells are penalized below
    ''' BoundaryValue - TolerCons.
    ''' </summary>
    Greater
End Enum
