' Helpers for the positioning analysis. WrapMDPREM narrows Long arguments to Integer for a native
' routine and copies the results back. SaveExecutedSettings writes the chosen model type and its
' sizes into a worksheet range, in two overloads for two setup forms. SetTempFiles creates and
' registers the scratch files, and opens append writers on the two data files. Start3DInterface
' guards Run3D, which builds segment names, per-row segment numbers and ideal-point coordinates
' from the analysis output and hands them to a Main3DClass window. The screen helpers read display
' size and DPI through Win32 calls.
Imports ConjointLib.ConjointGlobals.SPSSStatus
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports PLUSManaged
Imports System.Runtime.InteropServices
Imports System.CodeDom.Compiler
Imports System.IO
Imports MEXLgui.Main3DClass

Imports MEXLgui

Partial Public Class Connect


    ''' <summary>
    ''' Native entry point using the Cdecl convention. Every count and flag is a 32-bit Integer
    ''' passed by reference, so the native side can write back into it.
    ''' </summary>
    <DllImport("mnlwrapper.dll", EntryPoint:="mdprem", CallingConvention:=CallingConvention.Cdecl)> _
    Private Shared Function MDPREM(ByRef ret As Integer, ByVal tempstr As String, ByVal prefile As String, ByVal outfn As String, ByVal scratchfile1 As String, ByVal scratchfile2 As String, ByVal diafn As String, ByRef ns As Integer, ByRef np As Integer, ByRef nf As Integer, ByRef len As Integer, ByRef ipref As Integer, ByRef nrw As Integer, ByRef ityp As Integer, ByRef ifLogic As Integer, ByRef pSvdOut As Double, ByVal logFile As String, ByVal clsID As String) As Integer
    End Function

    'Converted to 64-bit call
    Private Function WrapMDPREM(ByRef ierr As Long, ByVal theDatFile As String, ByVal thePrefDatFile As String, ByVal outfn As String, ByVal scratchfile1 As String, ByVal scratchfile2 As String, ByVal diafn As String, ByRef ns As Long, ByRef np As Long, ByRef nf As Long, ByRef len As Long, ByRef ipref As Long, ByRef nrw As Long, ByRef ityp As Long, ByRef ifLogic As Long, ByRef pSvdOut As Double, ByVal logFile As String, ByVal clsID As String) As Long
        ' Integer copies are needed because callers hold Long values but the native routine
        ' expects 32-bit references. CInt throws an OverflowException if any value is outside
        ' Integer range.
        Dim intIerr, intNs, intNp, intNf, intLen, intIPRef, intNrw, intIType, intIfLogic As Integer
        intIerr = CInt(ierr)
        intNs = CInt(ns)
        intNp = CInt(np)
        intNf = CInt(nf)
        intLen = CInt(len)
        intIPRef = CInt(ipref)
        intNrw = CInt(nrw)
        intIType = CInt(ityp)
        intIfLogic = CInt(ifLogic)
        ' The return value is the native routine's result. pSvdOut is passed through by reference
        ' directly because its type already matches.
        WrapMDPREM = MDPREM(intIerr, theDatFile, thePrefDatFile, outfn, scratchfile1, scratchfile2, diafn, intNs, intNp, intNf, intLen, intIPRef, intNrw, intIType, intIfLogic, pSvdOut, logFile, ClassId)
        ' Copying every Integer back lets the caller's ByRef Longs see what the native routine
        ' wrote, including the error code in ierr.
        ifLogic = CLng(intIfLogic)
        ityp = CLng(intIType)
        nrw = CLng(intNrw)
        ipref = CLng(intIPRef)
        len = CLng(intLen)
        nf = CLng(intNf)
        np = CLng(intNp)
        ns = CLng(intNs)
        ierr = CLng(intIerr)
    End Function

    ''' <summary>
    ''' The layout is relative to range's top-left cell. The model type goes at offset (5,5). Both
    ''' preference-map types add "firstchoice" at (6,5). The two ideal-point types add a "seed:"
    ''' label and the seed at row offset 10. The four sizes go in row offset 5, columns 6 to 9.
    ''' range is late-bound, so Offset and Value resolve at run time.
    ''' </summary>
    Private Sub SaveExecutedSettings(ByRef frmSetup As frmSetupPositioning, ByRef range As Object, ByVal ns As Long, ByVal np As Long, ByVal nf As Long, ByVal seed As Integer, ByVal nrw As Long)
        If frmSetup.rbPerceptual.Checked Then
            range.Offset(5, 5).Value = "perceptual"
        ElseIf frmSetup.rbPrefMapVector.Checked Then
            range.Offset(5, 5).Value = "pref-vector"
            range.Offset(6, 5).Value = "firstchoice"
        ElseIf frmSetup.rbPrefMapIdeal.Checked Then
            range.Offset(5, 5).Value = "pref-ideal"
            range.Offset(6, 5).Value = "firstchoice"
            range.Offset(10, 5).Value = "seed:"
            range.Offset(10, 6).Value = seed
        Else
            range.Offset(5, 5).Value = "ideal"
            range.Offset(10, 5).Value = "seed:"
            range.Offset(10, 6).Value = seed
        End If
        Trace.WriteLine("    Set model type" & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' CInt stores a plain Integer in the cell and throws if ns exceeds Integer range. The same
        ' applies to np, nf and nrw below.
        range.Offset(5, 6).Value = CInt(ns)
        Trace.WriteLine("    Set model parameter1 to " & ns)
        Trace.Flush()
        range.Offset(5, 7).Value = CInt(np)
        Trace.WriteLine("    Set model parameter2 to " & np)
        Trace.Flush()
        range.Offset(5, 8).Value = CInt(nf)
        Trace.WriteLine("    Set model parameter3 to " & nf)
        Trace.Flush()
        range.Offset(5, 9).Value = CInt(nrw)
        Trace.WriteLine("    Set model parameter4 to " & nrw)
        Trace.Flush()
        Trace.WriteLine("    Set model parameters " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
    End Sub 'SaveExecutedSettings

    ''' <summary>
    ''' Same worksheet layout as the overload above, taking the other setup form type. The radio
    ''' buttons are tested in the same priority order, and "ideal" is the fallback when none of the
    ''' first three is checked.
    ''' </summary>
    Private Sub SaveExecutedSettings(ByRef frmSetup As frmPositioningSetup, ByRef range As Object, ByVal ns As Long, ByVal np As Long, ByVal nf As Long, ByVal seed As Integer, ByVal nrw As Long)
        If frmSetup.rbPerceptual.Checked Then
            range.Offset(5, 5).Value = "perceptual"
        ElseIf frmSetup.rbPrefMapVector.Checked Then
            range.Offset(5, 5).Value = "pref-vector"
            range.Offset(6, 5).Value = "firstchoice"
        ElseIf frmSetup.rbPrefMapIdeal.Checked Then
            range.Offset(5, 5).Value = "pref-ideal"
            range.Offset(6, 5).Value = "firstchoice"
            range.Offset(10, 5).Value = "seed:"
            range.Offset(10, 6).Value = seed
        Else
            range.Offset(5, 5).Value = "ideal"
            range.Offset(10, 5).Value = "seed:"
            range.Offset(10, 6).Value = seed
        End If
        Trace.WriteLine("    Set model type" & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        range.Offset(5, 6).Value = CInt(ns)
        Trace.WriteLine("    Set model parameter1 to " & ns)
        Trace.Flush()
        range.Offset(5, 7).Value = CInt(np)
        Trace.WriteLine("    Set model parameter2 to " & np)
        Trace.Flush()
        range.Offset(5, 8).Value = CInt(nf)
        Trace.WriteLine("    Set model parameter3 to " & nf)
        Trace.Flush()
        range.Offset(5, 9).Value = CInt(nrw)
        Trace.WriteLine("    Set model parameter4 to " & nrw)
        Trace.Flush()
        Trace.WriteLine("    Set model parameters " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
    End Sub

    ''' <summary>
    ''' Path.GetTempFileName creates each file empty on disk and returns its name through the ByRef
    ''' outputs. Registering each file with keepFile False lets the collection delete them when it
    ''' is cleaned up.
    ''' </summary>
    Private Sub SetTempFiles(ByRef tmpfiles As TempFileCollection, _
                                            ByRef theDatFile As String, ByRef thePrefDatFile As String, _
                                            ByRef theInputFile As String, ByRef theDiagFile As String, _
                                            ByRef theDiag2File As String, ByRef theScratch1File As String, _
                                            ByRef theScratch2File As String, ByRef swDatFile As StreamWriter, _
                                            ByRef swPrefFile As StreamWriter)
        tmpfiles.KeepFiles = False

        theInputFile = System.IO.Path.GetTempFileName
        theDiagFile = System.IO.Path.GetTempFileName
        theDiag2File = System.IO.Path.GetTempFileName
        theDatFile = System.IO.Path.GetTempFileName
        thePrefDatFile = System.IO.Path.GetTempFileName
        theScratch1File = System.IO.Path.GetTempFileName
        theScratch2File = System.IO.Path.GetTempFileName
        Trace.WriteLine("    Got temp files.  Data into " & theDatFile)
        Trace.WriteLine("                     Pref into " & thePrefDatFile)
        Trace.Flush()


        tmpfiles.AddFile(theInputFile, False)
        tmpfiles.AddFile(theDiagFile, False)
        tmpfiles.AddFile(theDiag2File, False)
        tmpfiles.AddFile(theDatFile, False)
        tmpfiles.AddFile(thePrefDatFile, False)
        tmpfiles.AddFile(theScratch1File, False)
        tmpfiles.AddFile(theScratch2File, False)
        ' AppendText on the empty files starts writing at their beginning. The two writers keep
        ' those files open until the caller closes them.
        swDatFile = File.AppendText(theDatFile)
        swPrefFile = File.AppendText(thePrefDatFile)
    End Sub


    ''' <summary>
    ''' Any exception from Run3D is caught and only traced, so a failure in the 3D viewer never
    ''' reaches the caller. A specific error box is shown only when both the message and the failing
    ''' method's name match.
    ''' </summary>
    Private Sub Start3DInterface(ByRef dataDS_OutData As Double(,), ByRef rngISegs As Object, _
                                 ByVal bPrefMapIdeal As Boolean, ByVal ns As Long, ByVal np As Long, _
                                 ByVal nf As Long, ByVal nrw As Long, ByVal dblMinDisplayedAttr As Double, _
                                 ByVal dblMinDisplayedPref As Double, ByRef pIdealPoints As Double(), ByRef pSvdOut As Double(), _
                                 ByRef variance As Double(), ByRef t2means As Double(), ByRef t2variances As Double(), _
                                 ByRef t2varexpl As Double(), ByRef p1labels As String(), ByRef p1xvals As Double(), _
                                 ByRef p1yvals As Double(), ByRef p1zvals As Double(), ByRef prefXvals As Double(), _
                                 ByRef prefYvals As Double(), ByRef prefZvals As Double())
        Try

            Run3D(nf, rngISegs, pSvdOut, p1labels, p1xvals, p1yvals, p1zvals, ns, np, nrw, _
                  dblMinDisplayedAttr, dblMinDisplayedPref, variance, t2means, t2variances, _
                  t2varexpl, bPrefMapIdeal, prefXvals, prefYvals, prefZvals, pIdealPoints, dataDS_OutData)

        Catch ex As Exception
            If (ex.Message.Contains("GeneralMatrix") And ex.TargetSite.ToString.Contains("UpdateMod3")) Then
                MessageBox.Show("GeneralMatrix needs to be recompiled.  No 3D.", "ME4XL Build Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If
            Trace.WriteLine(ex.Message)
            Trace.WriteLine(ex.StackTrace)
            Trace.Flush()
        End Try
    End Sub

    ''' <summary>
    ''' Segment names come from the first column of rngISegs, skipping its header row. Each
    ''' preference row is then tagged with a 1-based index into that name list, and everything is
    ''' copied onto a Main3DClass before its window is created.
    ''' </summary>
    Private Sub Run3D(ByVal nf As Long, ByRef rngISegs As Object, ByRef pSvdOut As Double(), ByRef p1labels As String(), ByRef p1xvals As Double(), ByRef p1yvals As Double(), ByRef p1zvals As Double(), ByVal ns As Long, ByVal np As Long, ByVal nrw As Long, ByVal dblMinDisplayedAttr As Double, ByVal dblMinDisplayedPref As Double, ByRef variance As Double(), ByRef t2means As Double(), ByRef t2variances As Double(), ByRef t2varexpl As Double(), ByVal bPrefMapIdeal As Boolean, ByRef prefXvals As Double(), ByRef prefYvals As Double(), ByRef prefZvals As Double(), ByRef pIdealPoints As Double(), ByRef dataDS_OutData As Double(,))
        Dim prefSegs As Integer()
        Dim segNames(0) As String
        Dim segName As String
        Dim isegs As New ArrayList
        Dim j1 As Object
        Dim i As Integer
        Dim j, k, i3 As Long
        Trace.WriteLine("MEXL3D0010:  Loading 3D interface")
        Trace.Flush()
        Dim m3d As New Main3DClass
        isegs.Clear()
        ' Without a segment range there is a single "All" segment. ReDim segNames(1) makes two
        ' slots, and the second stays Nothing.
        If rngISegs Is Nothing Then
            ReDim segNames(1)
            segNames.SetValue("All", 0)
        Else
            ' Rows 2 to Rows.Count are read, and each name is kept once in order of first
            ' appearance. For example, a column of header, A, B, A yields segNames {A, B}.
            For j1 = 1 To rngISegs.Rows.Count - 1
                segName = rngISegs.Cells(j1 + 1, 1).Value
                If Not isegs.Contains(segName) Then
                    isegs.Add(segName)
                End If
            Next j1
            ' If the range holds only its header, isegs is empty and ReDim with upper bound -1
            ' gives a zero-length array.
            ReDim segNames(isegs.Count - 1)
            Array.Clear(segNames, 0, segNames.Length)
            For i = 0 To isegs.Count - 1
                segNames.SetValue(isegs.Item(i), i)
            Next i
        End If
        m3d.svdOut = pSvdOut
        m3d.p1labels = p1labels
        m3d.p1x = p1xvals
        m3d.p1y = p1yvals
        m3d.p1z = p1zvals
        m3d.ns = ns
        m3d.np = np
        m3d.nrw = nrw
        m3d.nf = nf
        m3d.dblMinDisplayedAttr = dblMinDisplayedAttr
        m3d.dblMinDisplayedPref = dblMinDisplayedPref
        m3d.variance = variance
        m3d.attrmeans = t2means
        m3d.attrvar = t2variances
        m3d.attrvarExpl = t2varexpl
        ' Clone hands the viewer its own array, so later changes to segNames here do not reach it.
        m3d.segNames = segNames.Clone
        If bPrefMapIdeal Then
            m3d.prefmode = 1
            ' VB upper bounds make these arrays nrw+1 long, though only indices 0 to nrw-1 are
            ' filled below.
            ReDim prefXvals(nrw)
            ReDim prefYvals(nrw)
            ReDim prefZvals(nrw)
            For j = 0 To nrw - 1
                ' Row j's coordinates are read from pIdealPoints at j*nf+1, j*nf+2 and j*nf+3.
                ' With nf=4 and j=1 that is indices 5, 6 and 7. So pIdealPoints must have at least
                ' (nrw-1)*nf+4 elements.
                prefXvals(j) = pIdealPoints((j * nf) + 1)
                prefYvals(j) = pIdealPoints((j * nf) + 2)
                prefZvals(j) = pIdealPoints((j * nf) + 3)
            Next j
        Else
            ' In vector mode the pref arrays passed in by the caller go to the viewer unchanged.
            m3d.prefmode = 0
        End If
        m3d.prefXvals = prefXvals
        m3d.prefYvals = prefYvals
        m3d.prefZvals = prefZvals
        m3d.data = dataDS_OutData
        ReDim prefSegs(nrw)
        If rngISegs Is Nothing Then
            For k = 0 To nrw - 1
                prefSegs(k) = 1
            Next k
        Else
            For i3 = 0 To nrw - 1
                ' Row i3+2 mirrors the header skip above. IndexOf returns -1 for a name not in
                ' segNames, which gives segment 0 rather than a valid 1-based number.
                prefSegs(i3) = 1 + System.Array.IndexOf(segNames, rngISegs(i3 + 2, 1).Value.ToString)
            Next i3
        End If
        m3d.prefSegs = prefSegs
        Trace.WriteLine("MEXL3D0100:  Interface Configured... about to run")
        Trace.Flush()
        m3d.CreateWindow()
        Trace.WriteLine("MEXL3D0110:  Interface returned")
        Trace.Flush()
        m3d = Nothing
    End Sub


    ''' <summary>
    ''' Win32 imports for screen metrics and the screen device context, with handles declared as
    ''' Integer.
    ''' </summary>
    Private Declare Function GetSystemMetrics Lib "user32" _
    (ByVal nIndex As Integer) As Integer

    Private Declare Function GetDC Lib "user32" _
    (ByVal hwnd As Integer) As Integer

    Private Declare Function GetDeviceCaps Lib "gdi32" _
    (ByVal hDC As Integer, ByVal nIndex As Integer) As Integer

    Private Declare Function ReleaseDC Lib "user32" _
    (ByVal hwnd As Integer, ByVal hDC As Integer) As Integer
    Public Function ScreenWidth() As Long
        Dim Width As Long

        ' Index 0 asks GetSystemMetrics for the primary screen's width in pixels.
        Width = GetSystemMetrics(0)  ' get horizontal width

        Return Width
    End Function
    Public Function ScreenHeight() As Long
        Dim Height As Long

        ' Index 1 asks for the primary screen's height in pixels.
        Height = GetSystemMetrics(1)   ' get vertical height
        Return Height
    End Function
    Public Function PointsPerPixel() As Double
        Dim displayHandle As Integer
        Dim hdcPixelsPerInch As Integer
        Dim retVal As Integer
        Dim dblPointsPerPixel As Double
        Trace.WriteLine("        Determining PointsPerPixel...")
        Trace.Flush()
        displayHandle = GetDC(0) 'Get the handle to the Windows 'screen device context. Zero gets the whole screen.
        hdcPixelsPerInch = GetDeviceCaps(displayHandle, LOGPIXELSX)    'Get the number of pixels per logical inch
        ' A point is 1/72 inch, so points per pixel is 72 divided by DPI. At 96 DPI this gives
        ' 0.75, and at 120 DPI it gives 0.6.
        dblPointsPerPixel = 72 / hdcPixelsPerInch
        ' A DC obtained from GetDC must be released, so this call pairs with the GetDC above even
        ' though retVal is not checked.
        retVal = ReleaseDC(0, displayHandle) ' Release the hDC so other processes can use it.
        Trace.WriteLine("        PointsPerPixel = " & dblPointsPerPixel)
        Trace.Flush()
        Return dblPointsPerPixel
    End Function
End Class
