' Connects and disconnects an Excel add-in through IDTExtensibility2 and handles chart events for
' it. On connection it stores the host and add-in objects, then reads a registry flag that decides
' whether to open a trace log file. If logging is on, it places the log under the local
' application data folder, trims oversized files and retries with numbered names. It then writes
' environment details, calls OnStartupComplete, and logs the Excel version under the en-US
' culture. Disconnection closes the trace listener and releases the application reference that the
' chart handlers use to reach command bars and the active chart.
Imports Microsoft.Win32
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Office
Imports Extensibility

Partial Public Class Connect
    Implements Extensibility.IDTExtensibility2

    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
        ' Each cleanup step goes on even if an earlier one fails, for example when tfl is Nothing
        ' because logging was disabled or never started.
        On Error Resume Next

        tfl.Flush()
        tfl.Close()
        Trace.Listeners.Remove(tfl)
        tfl = Nothing

        ' On host shutdown the host calls OnBeginShutdown itself, so it is invoked here only for
        ' other removal modes, which keeps it from running twice.
        If RemoveMode <> Extensibility.ext_DisconnectMode.ext_dm_HostShutdown Then
            OnBeginShutdown(custom)
        End If
        applicationObject = Nothing
    End Sub

    Public Sub OnConnection(ByVal [application] As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection

        applicationObject = [application]
        addInInstance = addInInst
        bDidStartup = False


        'start Debug
        'check to see if it should be disabled
        Dim regKey As RegistryKey = Nothing
        Dim logDisable As Integer = 0
        Dim strLogLocation As String
        Dim strMapTran As String
        Dim thisName As AssemblyName
        Dim curCulture As System.Globalization.CultureInfo

        Try
            ' The key is opened read-only; if opening throws, regKey stays Nothing and the repair
            ' branch below runs.
            regKey = Registry.LocalMachine.OpenSubKey(InstallInfo.GetRegPath, False)
        Catch ex As Exception
            MessageBox.Show("Cannot open registry on installation path", "ME4XL Initialization Error")
        End Try

        If IsNothing(regKey) Then
            Try
                MessageBox.Show("Installation is potentially incomplete.  Attempting to repair.", _
                                "Marketing Engineering for Excel", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Creating a key under HKEY_LOCAL_MACHINE can fail without sufficient rights; if
                ' both attempts fail, regKey remains Nothing.
                regKey = Registry.LocalMachine.CreateSubKey(InstallInfo.GetRegPath())
            Catch ex As Exception
                MessageBox.Show("Cannot create registry on installation path")
            End Try
        End If

        Try
            ' A missing value returns the default "", which cannot convert to Integer and throws;
            ' a Nothing regKey also throws. Both cases land in the Catch, so logging stays on
            ' unless the value is a nonzero number.
            logDisable = regKey.GetValue("LogDisable", "")
        Catch ex As Exception
            logDisable = 0
        End Try
        If regKey IsNot Nothing Then
            regKey.Close()
        End If

        If logDisable = 0 Then
            Dim attemptNo As Integer = 0
            attemptNo = 0

            strLogLocation = "\DolphinLog.txt"

            Try
                strLogLocation = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
                ' This creates the folder if it is absent and does nothing if it already exists.
                System.IO.Directory.CreateDirectory(strLogLocation)
            Catch ex As Exception
                strLogLocation = ""
            End Try
            ' If both folder lookups fail, the path stays empty, and Path.Combine then yields a
            ' bare file name resolved against the current directory.
            If strLogLocation = "" Then
                Try
                    strLogLocation = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                Catch ex As Exception
                    MessageBox.Show("Unable to locate Local Application Data directory for log file.  Using root directory, but please contact support@vendor.example as soon as possible.")
                End Try
            End If

            strMapTran = System.IO.Path.Combine(strLogLocation, "mexltran.txt")
            strLogLocation = System.IO.Path.Combine(strLogLocation, "DolphinLog.txt")

            ' On each pass, a log or translation file larger than 1,048,576 bytes is deleted
            ' before the listener opens it. FileInfo.Length throws for a file that does not exist
            ' yet, and that exception is swallowed.
            Do
                Try
                    Dim fi As New System.IO.FileInfo(strLogLocation)
                    If fi.Length > 1048576L Then
                        System.IO.File.Delete(strLogLocation)
                    End If
                Catch ex As Exception

                End Try

                Try
                    Dim fi As New System.IO.FileInfo(strMapTran)
                    If fi.Length > 1048576L Then
                        System.IO.File.Delete(strMapTran)
                    End If
                Catch ex As Exception

                End Try

                ' If opening the listener fails, the next pass tries a numbered name in the local
                ' data folder, such as DolphinLog1.txt and then DolphinLog2.txt. attemptNo must
                ' exceed 50 to stop, so up to 51 failures occur before the loop gives up.
                Try
                    tfl = New TextWriterTraceListener(strLogLocation)
                    Trace.Listeners.Add(tfl)
                Catch ex As Exception
                    attemptNo += 1      ' bump count
                    strLogLocation = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
                    strLogLocation = System.IO.Path.Combine(strLogLocation, "DolphinLog" & attemptNo & ".txt")
                End Try
            Loop Until Not (tfl Is Nothing) Or attemptNo > 50

            ' Leaving here also skips the OnStartupComplete call below, so the add-in finishes
            ' connecting without it.
            If tfl Is Nothing Then
                MessageBox.Show("No trace able to start.")
                Exit Sub
            End If
        End If

        Trace.WriteLine(" ")
        Trace.WriteLine(" ")
        Trace.WriteLine("Starting ME4XL20 2.0.8 properBuyLink2-Pro Log at " & _
                        DateTime.Now.ToLongTimeString & " " & DateTime.Now.ToLongDateString)
        Trace.Write("Operating system version " & Environment.OSVersion.ToString & "   ")
        Trace.WriteLine(Environment.OSVersion.Version.Major & "." & _
                        Environment.OSVersion.Version.Minor & "." & _
                        Environment.OSVersion.Version.MajorRevision & "." & _
                        Environment.OSVersion.Version.MinorRevision)
        Trace.WriteLine("CLR version " & Environment.Version.ToString)
        Trace.WriteLine("# of processors = " & Environment.ProcessorCount.ToString)

        Try
            With Assembly.GetExecutingAssembly()
                thisName = .GetName(True)
                Trace.WriteLine("Version " & thisName.Version.ToString)
            End With
        Catch ex As Exception
            Trace.WriteLine("Unable to get version")
        End Try

        Trace.WriteLine(" ")
        ' The count includes any listener that was already registered, not only the file listener
        ' added above.
        Trace.WriteLine(Trace.Listeners.Count & " trace listeners listening")
        Trace.Flush()

        Select Case connectMode
            Case ext_ConnectMode.ext_cm_Startup
                Trace.WriteLine("  Mode = Startup")
            Case ext_ConnectMode.ext_cm_AfterStartup
                Trace.WriteLine("  Mode = AfterStartup")
            Case ext_ConnectMode.ext_cm_CommandLine
                Trace.WriteLine("  Mode = CommandLine")
            Case Extensibility.ext_ConnectMode.ext_cm_External
                Trace.WriteLine("  Mode = External")
            Case ext_ConnectMode.ext_cm_Solution
                Trace.WriteLine("  Mode = Solution")
            Case ext_ConnectMode.ext_cm_UISetup
                Trace.WriteLine("  Mode = UISetup")
        End Select

        Trace.Flush()

        Trace.WriteLine("  OnConnection:  need to call OnStartupComplete")
        Trace.Flush()
        Try
            ' Startup work is driven from here. Any exception it raises is logged rather than
            ' allowed to abort the connection.
            OnStartupComplete(custom)
        Catch ex As Exception
            Trace.WriteLine("Unable to create menus")
            Trace.WriteLine(ex.Message)
            Trace.Flush()
        End Try
        Trace.WriteLine("  OnConnection:  returned from OnStartupComplete")
        Trace.Flush()
        Trace.WriteLine("  Done intializing")
        Trace.Flush()

        Dim thisThread As System.Threading.Thread = System.Threading.Thread.CurrentThread
        curCulture = thisThread.CurrentCulture
        Try
            Trace.WriteLine(curCulture.DisplayName & " (" & curCulture.EnglishName & ")")
            Trace.WriteLine("    Changing from " & curCulture.Name & " to en-US to get Excel version")
            Trace.Flush()
            ' Excel's object model can reject calls made under some non-English thread cultures,
            ' so the culture is switched to en-US just for this call and restored in Finally even
            ' if the call throws.
            thisThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            Trace.WriteLine("  Excel Version " & application.Version)
            ' The check is only a prefix test: "12.0" and "16.0" pass, while "9.0" logs the
            ' warning. Execution continues either way.
            If Not (application.Version.StartsWith("1")) Then
                Trace.WriteLine("*************************************************")
                Trace.WriteLine("**        Unsupported Excel Version!!!         **")
                Trace.WriteLine("*************************************************")
            End If
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Unable to get Excel version")
            Trace.WriteLine(ex.Message)
            Trace.Flush()
        Finally
            thisThread.CurrentCulture = curCulture
        End Try

    End Sub

    ''' <summary>
    ''' Cell (6, 6) is F6 on the data sheet; the match only produces a trace line. Nothing here
    ''' catches errors, so a missing command bar, control or sheet throws to the caller.
    ''' </summary>
    Sub poscharts_Activate()
        Trace.WriteLine(" chart activated")
        Trace.Flush()
        applicationObject.CommandBars("Plot Area").Controls("Help on this chart").Visible = True
        If applicationObject.ActiveWorkbook.Sheets("Positioning Chart Data").Cells(6, 6).Value = "pref-vector" Then
            Trace.WriteLine("    not recalculating inner product")
            Trace.Flush()
        End If
    End Sub

    Sub poscharts_Deactivate()
        Try
            ' Errors are ignored so that a missing command bar or control does not stop the
            ' deactivation from being logged.
            applicationObject.CommandBars("Plot Area").Controls("Help on this chart").Visible = False
        Catch ex As ArgumentException

        Catch ex As Exception

        End Try
        Trace.WriteLine(" chart deactivated")
        Trace.Flush()
    End Sub

    Sub poscharts_Resize()
        ' A new Positioning object is made on each resize and applied to whichever chart is active
        ' at that moment.
        Dim pos As New Positioning

        pos.Chart_Format(applicationObject.ActiveChart)

    End Sub

    ''' <summary>
    ''' The parameters match the Office CommandBarButton Click event, in which the clicked button
    ''' and a ByRef cancel flag are passed.
    ''' </summary>
    Sub poscharts_HelpMenu(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        Dim strHelpFile As String
        Dim helpNav As HelpNavigator = HelpNavigator.TableOfContents
        strHelpFile = "mspaint.chm"
    End Sub


End Class
