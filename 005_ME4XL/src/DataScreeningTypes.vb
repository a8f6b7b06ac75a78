''' <summary>
''' What the user chose in frmDataScreenOptions; DataScreening acts on it.
''' </summary>
Public Enum enDataScrnOptions
    OutputResultAndAbort = 0
    DeleteAndTryAgain = 1
    Abort = 2
    [Continue] = 3
End Enum

''' <summary>
''' The buttons of frmDataScreeningDeletePrompt. The prompt casts the answer by number to
''' enDataScrnOptions, so each value is the number of the option it stands for. A close by the
''' title bar leaves 0 (No): the column is kept.
''' </summary>
Public Enum enDataScrnDeleteOptions
    Yes = enDataScrnOptions.DeleteAndTryAgain
    No = enDataScrnOptions.OutputResultAndAbort
    YesToAll = enDataScrnOptions.Abort
    NoToAll = enDataScrnOptions.Continue
End Enum

''' <summary>
''' The ways frmDataScreeningSelectTask offers to deal with missing values.
''' </summary>
Public Enum enTask
    ListwiseDeletion
    Average
    Median
    Regression
End Enum

''' <summary>
''' What DataScreening found or did.
''' </summary>
Public Enum enDataScreenOutput
    ZeroDeterminant
    EigenRatioColl
    ZeroVariance
    DataFixed
    Complicated
    HighCorrelation
    SingleColumnColl
End Enum
