''' <summary>
''' Maps a numeric error code to its message by using the code as an index into _msgs. A code of
''' 0 gives the first entry, which is "". A code below 0 or past the end of the table throws
''' IndexOutOfRangeException.
''' </summary>
Public Class FortranErrorDat
    ''' <summary>
    ''' Holds the index that the instance ToString reads from the shared message table. Only the
    ''' Integer constructor assigns it, and nothing changes it afterwards, so an instance always
    ''' maps to the same message. The value is not checked when it is stored. A code outside 0
    ''' through _msgs.Length - 1 therefore goes unnoticed until ToString runs, and only then does
    ''' the array access throw. Constructing an instance with a bad code is never an error in
    ''' itself.
    ''' </summary>
    Private _code As Integer
    ''' <summary>
    ''' Each entry's position is its error code. The empty strings hold the places of codes that
    ''' have no message. Inserting or removing an entry would shift the message of every later
    ''' code, so entries can only be edited in place or appended.
    ''' </summary>
    Private Shared _msgs() As String = _
{ _
"", _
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
"Internal error in Hierarchical Clustering routine.  Check your data.  If this persists, save a copy of the data file and contact support at www.support-desk.example.", _
"No suitable K-Means cluster solution could be found for this data set. Try changing the desired number of clusters, or standardize the data (by choosing the Standardize option) when running this analysis.", _
"Internal error in K-Means clustering routine.  Check your data. If this persists, save a copy of your data file and contact support at www.support-desk.example.", _
"The number of observations in discriminant analysis file does not correspond with the number of observations in cluster analysis file.  Check your input data.", _
"Some data element(s) was assigned to a non-existent cluster.  Check your input data.", _
"There is at least one empty cluster.  Cannot complete discriminant analysis.", _
"Input data for discriminant analysis are highly collinear.  Try dropping some highly correlated variables before running the program.", _
"Did not converge in eigen value routines.  Check your raw data for high correlations between variables.", _
"Internal error in memory allocation procedure.  Try closing other applications and run the program again. If this problem persists, contact support at www.support-desk.example. ", _
"At least one of the variables for discriminant analysis has a variance of 0. Check your data files.", _
"Some internal error occured in the classification procedure of cluster analysis. Perhaps, there was some problem with disk space available on your system.  If this error persists, contact support at www.support-desk.example. ", _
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
"It was not possible to generate a suitable model for the attributes and options you specified.  Try altering the number of attributes or the options within attributes. If the problem persists, contact support at www.support-desk.example.", _
"It was not possible to satisfy the ordering constraints for a respondent.  The partworth estimates for this respondent will be set to 0 for all attribute levels.  You may remove this respondent from the data set and re-run the analysis, or try changing the constraints to ""Unordered"" for one or more attributes.", _
"The number of product profiles included in the conjoint design is insufficient for estimation of part worth utilities.  You should try changing the constraints to ""Unordered"" for one or more attributes.  Alternatively, you could re-design the study imposing the ordering constraints at the design stage of the conjoint analysis, before data are collected from respondents.", _
"There is some error in the input file you specified with the predefined profiles.  Check this file to see if it contains positive integers separated by space.", _
"A required file for conjoint analysis is missing or damaged.  Install the software again.", _
"Every attribute must have at least two options.  Use the Edit Attributes and Options menu option to change your design.", _
"The number of attributes and/or options is less than what is required to successfully operate this program.  Use the 'Edit Attributes and Options' menu option to change your design.", _
"", _
"Internal error in computing part worths.  If this persists, contact support at www.support-desk.example.", _
"The maximum number of new products that you can evaluate with this version is 5000.  You won't be able to use the 'Optimal product concepts option,' if there are more than this number of product concepts to evalute.", _
"The maximum number of existing product concepts you can define is 8.  Change and try again.", _
"Some error was encountered in opening files required for computing market shares. If the problem persists, contact support at www.support-desk.example.", _
"The maximum number of respondents you can include for analysis is 200.", _
"The factor analysis routine failed to converge. Check your data, and try again.  If the problem persists, contact support at www.support-desk.example.", _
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
"Internal error in preference mapping procedure. If this error persists, contact support at www.support-desk.example.", _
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
"None of the discriminant functions was significant.  Try running the program with higher significance level." _
}

    ''' <summary>
    ''' Leaves _code at 0, so ToString returns the first entry, which is "".
    ''' </summary>
    Sub New()
    End Sub

    ''' <summary>
    ''' Accepts any Integer, including negative values and values past the end of the table. No
    ''' range check happens here, so construction always succeeds. Any failure is pushed to the
    ''' first ToString call. Callers that need to validate a code up front must compare it with the
    ''' table length themselves, because this class offers no method for that.
    ''' </summary>
    Sub New(ByVal code As Integer)
        ' Stores the code as given. For example, New FortranErrorDat(5) followed by ToString
        ' returns entry 5, the matrix inversion message. New FortranErrorDat(7) lands on one of
        ' the blank placeholder slots, so ToString returns "". That is the same result the
        ' parameterless constructor gives for code 0. Callers therefore cannot tell an unused code
        ' from "no error" by the returned text alone.
        _code = code
    End Sub

    ''' <summary>
    ''' Declared Overloads rather than Overrides, so a call made through an Object-typed
    ''' reference runs Object.ToString and does not return the message.
    ''' </summary>
    Public Overloads Function ToString() As String
        ' Reads directly from the shared array and does no bounds check, so an index outside the
        ' array surfaces here as IndexOutOfRangeException. The returned string is the table entry
        ' itself, so an empty result means the code maps to a placeholder slot rather than to a
        ' missing lookup. The result depends only on _code and the fixed table. Repeated calls on
        ' the same instance return the same text.
        Return _msgs(_code)
    End Function


    ''' <summary>
    ''' Lets a caller look up a message without creating an instance. It has the same range rule
    ''' as the instance version.
    ''' </summary>
    Public Overloads Shared Function ToString(ByVal code As Integer) As String
        ' Does the same indexing as the instance method but ignores any instance state, so it
        ' works without constructing an object. For example, FortranErrorDat.ToString(12) returns
        ' the message about more than 200 data points or more than 9 clusters. A code such as -1
        ' throws IndexOutOfRangeException here just as it would through the instance path. A
        ' Shared method and an instance method both named ToString can coexist because their
        ' parameter lists differ.
        Return _msgs(code)
    End Function

End Class
