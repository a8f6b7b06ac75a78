Imports PLUS.manmath
Imports System
Imports System.Windows
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Imports ME4XL.Utils

Partial Public Class CLVAnalysis

    ''' <summary>
    ''' These three headers follow the same order as the first three entries of the template
    ''' sequence listed below.
    ''' </summary>
    Private _sColHeaders() As String = {"Number of customers", "Gross margins", "Marketing costs, next period"}

    Private _rngTmpl As Object


#Region "properties"
    Private _CurrentJob As enCLV = enCLV.None
    Private CLVPref As New CLVPreferences
    Private SelCLVPref As New CLVPreferences
#End Region

#Region "Results"

    'Template sequence
    'number of customers
    'gross margins
    'marketing costs
    'number of customers in segment base
    'cust. base life time value
    'retention matrix


    ''' <summary>
    ''' ArrayList stores items as Object, so readers must cast each entry back to its type.
    ''' </summary>
    Private _aRetentionList As New ArrayList()



#End Region

End Class
