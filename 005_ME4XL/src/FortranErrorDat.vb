' Turns numeric error codes into message text for the user. One shared array holds an entry per
' code. An instance keeps the code given to its constructor and returns that entry from ToString,
' while the shared ToString(code) looks up a code without creating an instance. Messages are
' returned exactly as stored, with no formatting or inserted values.
Option Strict On
Option Explicit On 

''' <summary>
''' Encapsulation to take care of descriptions for MEBase error codes.
''' </summary>
''' <remarks></remarks>

Public Class FortranErrorDat

#Region "Private Strings for error messages."

    ''' <summary>
    ''' The array index is the code, so entry 1 is the message about opening the data input file,
    ''' and inserting or removing an entry shifts every later code. Empty entries fill unused codes
    ''' such as 0 and 7 to 9, plus several longer runs, and those codes return empty text. Nearby
    ''' codes tend to share an analysis: the lowest cover data input and matrix routines, the teens
    ''' and twenties cover clustering and discriminant analysis, the forties and early fifties cover
    ''' conjoint analysis and market shares, and the seventies and eighties cover preference
    ''' mapping.
    ''' </summary>
    Shared _msgs() As String = {"", _
        "Could not open input file containing your data. Check to make sure that the data file name is correctly specified.", _
        "Data size is larger than permitted.  Either the number of rows is larger than 100, or the number of columns is larger than 15.", _
        "Maximum number of dimensions that you can specify is 3.  Use Setup Menu option to change the required number of dimensions.", _
        "Could not read data from your input file.  Check to make sure that data file has the appropriate number of rows and columns, and that the data matrix consists of numbers.", _
        "Problems encountered in matrix inversion routines.  Check your raw data for high correlations between variables.", _
        "Did not converge in eigen value routines. Check your raw data for high correlations between variables.", _
        "", _
        "", _
        "", _
        "The number of rows (cases) should be at least equal to 10.", _
        "Could not open input file containing raw data.  Check to make sure that your data file name is correctly specified.", _
        "Data size is larger than permitted. Either the number of data points is larger than 200, or the number of clusters specified is larger than 9.", _
        "The number of clusters specified is larger than the number of variables. Suggested action: Choose number of clusters to be less than or equal to the number of variables.", _
        "Internal error in Hierarchical Clustering routine.  Check your data.  If this persists, save a copy of the data file and contact support at www.vendor.example.", _
        "No suitable K-Means cluster solution could be found for this data set. Try changing the desired number of clusters, or standardize the data (by choosing the Standardize option) when running this analysis.", _
        "Internal error in K-Means clustering routine.  Check your data. If this persists, save a copy of your data file and contact support at www.vendor.example.", _
        "The number of observations in discriminant analysis file does not correspond with the number of observations in cluster analysis file.  Check your input data.", _
        "Some data element(s) was assigned to a non-existent cluster.  Check your input data.", _
        "There is at least one empty cluster.  Cannot complete discriminant analysis.", _
        "Input data for discriminant analysis are highly collinear.  Try dropping some highly correlated variables before running the program.", _
        "Did not converge in eigen value routines.  Check your raw data for high correlations between variables.", _
        "Internal error in memory allocation procedure.  Try closing other applications and run the program again. If this problem persists, contact support at www.vendor.example. ", _
        "At least one of the variables for discriminant analysis has a variance of 0. Check your data files.", _
        "Some internal error occured in the classification procedure of cluster analysis. Perhaps, there was some problem with disk space available on your system.  If this error persists, contact support at www.vendor.example. ", _
        "A problem was encountered in reading the data for classification.  Check your data to make sure that the data set is correctly specified, and that the data contains numerical values in the appropriate columns.", _
        "", _
        "", _
        "", _
        "", _
        "", _
        "", _
        "", _
        "", _
        "", _
        "", _
        "", _
        "", _
        "Check your input file. At least one row of data has a variance of 0.", _
        "No part worth was greater than 0.0.  Please check your input data files for conjoint analysis.", _
        "This version allows you to have at most six attributes each with a maximum of 4 options. Use the Edit Attributes and Options menu option under the Scenario menu to change your design.", _
        "", _
        "It was not possible to generate a suitable model for the attributes and options you specified.  Try altering the number of attributes or the options within attributes. If the problem persists, contact support at www.vendor.example.", _
        "It was not possible to satisfy the ordering constraints for a respondent.  The partworth estimates for this respondent will be set to 0 for all attribute levels.  You may remove this respondent from the data set and re-run the analysis, or try changing the constraints to ""Unordered"" for one or more attributes.", _
        "The number of product profiles included in the conjoint design is insufficient for estimation of part worth utilities.  You should try changing the constraints to ""Unordered"" for one or more attributes.  Alternatively, you could re-design the study imposing the ordering constraints at the design stage of the conjoint analysis, before data are collected from respondents.", _
        "There is some error in the input file you specified with the predefined profiles.  Check this file to see if it contains positive integers separated by space.", _
        "A required file for conjoint analysis is missing or damaged.  Install the software again.", _
        "Every attribute must have at least two options.  Use the Edit Attributes and Options menu option to change your design.", _
        "The number of attributes and/or options is less than what is required to successfully operate this program.  Use the 'Edit Attributes and Options' menu option to change your design.", _
        "", _
        "Internal error in computing part worths.  If this persists, contact support at www.vendor.example.", _
        "The maximum number of new products that you can evaluate with this version is 5000.  You won't be able to use the 'Optimal product concepts option,' if there are more than this number of product concepts to evalute.", _
        "The maximum number of existing product concepts you can define is 8.  Change and try again.", _
        "Some error was encountered in opening files required for computing market shares. If the problem persists, contact support at www.vendor.example.", _
        "The maximum number of respondents you can include for analysis is 200.", _
        "The factor analysis routine failed to converge. Check your data, and try again.  If the problem persists, contact support at www.vendor.example.", _
        "", _
        "", _
        "", _
        "", _
        "", _
        "", _
        "", _
        "", _
        "", _
        "", _
        "", _
        "", _
        "", _
        "", _
        "Internal error in preference mapping procedure. If this error persists, contact support at www.vendor.example.", _
        "Incorrect data input for preference mapping.  Check your input file.", _
        "", _
        "", _
        "", _
        "", _
        "More than 20% of the outputs of the preference map model are anti-ideal points, making interpretation difficult.  Try running the vector model, i.e., don't select the ideal point option in the Setup menu.", _
        "", _
        "", _
        "", _
        "", _
        "", _
        "Maximum number of rows allowed for preference mapping is 100.", _
        "Maximum number of columns allowed for preference mapping is 15.", _
        "None of the discriminant functions was significant.  Try running the program with higher significance level."}

#End Region
#Region "Private Properties"

    ''' <summary>
    ''' Only the code-taking constructor sets this; with the parameterless constructor it stays 0,
    ''' which maps to the empty first entry.
    ''' </summary>
    Private _code As Integer

#End Region
#Region "Public Properties"

    ''' <summary>
    ''' Returns the error code for the error.
    ''' </summary>
    ''' <value>Returns the error code.</value>
    ''' <returns>Returns the error code as integer type.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Code() As Integer
        Get
            Return _code
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Exists simply so that new can be called on it.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Creates an instance of the error message given by code.
    ''' </summary>
    ''' <param name="code">Code of the error message.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal code As Integer)
        ' The code is not range-checked here; a value below 0 or above the array's upper bound
        ' raises IndexOutOfRangeException only when ToString reads it.
        _code = code

    End Sub

    ''' <summary>
    ''' Returns the message.
    ''' </summary>
    ''' <returns>Returns the description for the <b>MEBase.dll</b> error code.</returns>
    ''' <remarks></remarks>
    Public Overloads Function ToString() As String
        ' Because this is declared Overloads rather than Overrides, the message comes back only
        ' through a FortranErrorDat reference; through an Object reference, or any code that calls
        ' ToString polymorphically, the inherited Object.ToString runs instead.
        Return _msgs(_code)
    End Function

    ''' <summary>
    ''' Static class method to take a message number and return the string.
    ''' </summary>
    ''' <param name="code">Message Code.</param>
    ''' <returns>String for the message code.</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function ToString(ByVal code As Integer) As String
        ' Uses the same shared array and the same range rule as the instance method, for callers
        ' that hold only a code.
        Return _msgs(code)
    End Function

#End Region

End Class
