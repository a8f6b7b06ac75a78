' Holds the class-level state for an analysis driven from Excel through Office interop, and
' declares the native entry point `run_model` that does the estimation. Fields keep the template
' and analysis workbooks and worksheets, two template forms, and counts of respondents, cases,
' alternatives and variables, along with their flags. Two separate preference objects, a
' respondent ID list and a percent threshold are also kept here. `run_model` takes counts, file
' paths, iteration limits and error tolerances by value, and passes its results back through its
' ByRef arguments.
Option Strict On
Option Explicit On

Imports Microsoft.Office
Imports mfc = Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms

Partial Public Class MNLAnalysis

    ''' <summary>
    ''' Public fixed identifier string; `run_model` also takes a parameter named ClassID.
    ''' </summary>
    Public ClassId As String = "B91F0FA3-A9DA-4380-89CA-AA99BB491808"

#Region " Structures "

#End Region

#Region " Declarations "
    Private Const HiddenSheetName As String = "me_mnl_hidden"
    Private Const Choice As Integer = 1

    '//// Class level references to Excel structures
    Private xlApp As Microsoft.Office.Interop.Excel.Application
    Private _wbTmpl As Excel.Workbook
    Private _wksMNLTmpl As Excel.Worksheet
    Private _wksMNLHidden As Excel.Worksheet
    Private frmSimpleTmpl As frmMNLSimpleTemplate
    Private frmIATmpl As frmMNLInteractiveTemplate

    ''' <summary>
    ''' These counts start at zero until the class sets them.
    ''' </summary>
    Private _iRespondents As Integer
    Private _iCases As Integer
    Private _iAlternatives As Integer
    Private _iVariables As Integer

    Private _iRow As Integer
    Private _iCol As Integer

    Private _rngChData As Excel.Range

    ''' <summary>
    ''' Starts at enMNL.None, so no job counts as current until one is assigned.
    ''' </summary>
    Private _CurrentJob As enMNL = enMNL.None

    Private _sVariables() As String
    Private _sAlternatives() As String

    ''' <summary>
    ''' These are two separate instances, so changing one does not alter the other.
    ''' </summary>
    Private MNLPref As New MNLPreferences
    Private SelMNLPref As New MNLPreferences

    ''' <summary>
    ''' Availability flags start as False.
    ''' </summary>
    Private _bRespondentsAvailable As Boolean
    Private _bCasesAvailable As Boolean
    Private _bAlternativesAvailable As Boolean

#End Region

#Region " Private Helper Functions "

#End Region

#Region " Event Handlers "

#End Region

#Region " Data Structures "
    Private _wbAnalysis As Excel.Workbook
    Private _wksAnalysis As Excel.Worksheet
    Private wbOrig As Excel.Workbook

    ''' <summary>
    ''' Created empty with each instance and holds untyped Object entries.
    ''' </summary>
    Private _arRespondentID As New System.Collections.ArrayList

    ''' <summary>
    ''' Starts at zero; `run_model` takes a by-value argument of the same name.
    ''' </summary>
    Private _lPercent_threshold As Integer

#End Region

    ''' <summary>
    ''' With no Ansi or Unicode keyword, this Declare marshals each ByVal String as an ANSI string.
    ''' Each ByRef argument passes the address of the caller's variable, so the native code writes
    ''' its results straight into it. The As Long return is a 64-bit integer in Visual Basic.
    ''' </summary>
    Public Declare Function run_model Lib "mnlwrapper.dll" (ByVal vars As Integer, _
                                                            ByVal alts As Integer, _
                                                            ByVal lstfile As String, _
                                                            ByVal logfile As String, _
                                                            ByVal datafile As String, _
                                                            ByVal summaryfile As String, _
                                                            ByVal HWND As Integer, _
                                                            ByVal HINST As Integer, _
                                                            ByVal max_segments As Integer, _
                                                            ByVal _lPercent_threshold As Integer, _
                                                            ByVal max_it_e_step As Integer, _
                                                            ByVal max_it_m_step As Integer, _
                                                            ByVal ll_error As Double, _
                                                            ByVal gr_error As Double, _
                                                            ByVal parameter_error As Double, _
                                                            ByVal objective_func_error As Double, _
                                                            ByVal split_type As Integer, _
                                                            ByVal constants As Integer, _
                                                            ByVal inifile As String, _
                                                            ByVal external_viewer As String, _
                                                            ByVal ClassID As String, _
                                                            ByRef UserSegs As Integer, _
                                                            ByRef PredSize As Integer, _
                                                            ByRef RecSegs As Integer, _
                                                            ByRef VarAvg As Double, _
                                                            ByRef Coefficients As Double, _
                                                            ByRef confusion As Integer, _
                                                            ByRef Elasticities As Double, _
                                                            ByRef Estimation As Double, _
                                                            ByRef Criterion As Double) As Long

End Class
