''' <summary>
''' Drives a page-by-page editor over a StudyDesign: page 0 edits the attribute list, and page n
''' edits the levels of attribute n-1. The UI reports the input text and the selected row, then asks
''' the Enabled and caption methods what to allow and show. Add, move and delete calls go to the
''' design's attribute or level methods according to currPage. An ordering chosen before its
''' attribute exists waits in newOrdering until ClickAddToList passes it to AddAttribute, and
''' getNextAction and getPrevAction return the page to go to.
''' </summary>
Public Class StudyDesignController

#Region "Variables"

    Protected design As StudyDesign
    ''' <summary>
    ''' Selected row index, or -1 for none; New and setPage both reset it.
    ''' </summary>
    Protected currSel As Integer
    Protected currPage As Integer     ' If 0 -> Attributes; else the level of the specified attribute - 1
    Protected inputText As String     ' The current text that's in the input box

    ''' <summary>
    ''' Ordering picked for the attribute still being typed; ClickAddToList consumes it and resets
    ''' it to 0.
    ''' </summary>
    Private newOrdering As Integer = 0
    Private newOrderingEnabled As Boolean = False

#End Region


#Region "Button states and caption strings"

    Public Sub New(ByVal value As StudyDesign)
        design = value
        currSel = -1

        newOrdering = 0
        newOrderingEnabled = False

        inputText = ""
    End Sub

    ''' <summary>
    ''' Switching page clears the selection and input, so a row index from one list is never applied
    ''' to another.
    ''' </summary>
    Public Sub setPage(ByVal pageNo As Integer)
        currPage = pageNo
        currSel = -1
        inputText = ""
    End Sub

    ''' <summary>
    ''' Add is allowed only for nonblank text that is not a case-insensitive duplicate in the
    ''' current page's list.
    ''' </summary>
    Public Function AddToListEnabled() As Boolean
        If inputText <> "" Then
            If currPage = 0 Then
                If design.canAddAttribute(inputText) Then
                    Return True
                End If
                Return False
            Else
                If design.CanAddLevel(currPage - 1, inputText) Then
                    Return True
                End If
                Return False
            End If
        End If
        Return False
    End Function

    Public Function UpEnabled() As Boolean
        ' And evaluates both sides, so getNumItems runs, and throws on an invalid page, even when
        ' nothing is selected.
        If getNumItems() > 1 And currSel > 0 Then
            Return True
        End If
        Return False
    End Function

    Public Function DownEnabled() As Boolean
        If getNumItems() > 1 And currSel > -1 And currSel < getNumItems() - 1 Then
            Return True
        End If
        Return False
    End Function

    Public Function DeleteEnabled() As Boolean
        If currSel > -1 Then
            Return True
        End If
        Return False
    End Function

    Public Function CancelEnabled() As Boolean
        Return True
    End Function

    Public Function PrevEnabled() As Boolean
        Return True
    End Function

    Public Function NextEnabled() As Boolean
        Dim nm As Integer = getNumItems()
        ' The attribute page needs more than 2 attributes, and a level page needs more than 1
        ' level.
        If (currPage = 0 And nm > 2) Or (currPage > 0 And nm > 1) Then
            Return True
        End If
        Return False
    End Function


    Public Function getFullCaption() As String
        If currPage = 0 Then
            Return "Enter the attributes of your Conjoint study"
        Else
            Return "Enter the levels for the """ & design.getAttribute(currPage - 1) & """ attribute"
        End If
    End Function

    Public Function getAttribOrLevelGroup() As String
        If currPage = 0 Then
            Return "Attributes"
        Else
            Return "Levels for """ & design.getAttribute(currPage - 1) & """"
        End If
    End Function

    Public Function getAttribOrLevelList() As String
        If currPage = 0 Then
            Return "List of Attributes:"
        Else
            Return "List of Levels for """ & design.getAttribute(currPage - 1) & """:"
        End If
    End Function

    Public Function getNewAttribOrLevel() As String
        If currPage = 0 Then
            Return "New Attribute:"
        End If
        Return "New Level:"
    End Function

    Public Sub selInList(ByVal selId As Integer)
        currSel = selId
    End Sub

    Public Sub setInputText(ByVal value As String)
        inputText = value
    End Sub

    Public Function getInputText() As String
        Return inputText
    End Function

#End Region

#Region "ContentList"

    ''' <summary>
    ''' On the attribute page, the pending ordering is handed to AddAttribute and reset to
    ''' unordered; a level page adds to attribute currPage-1. The design's Boolean result is
    ''' dropped, so a refused entry is visible only through the design's getDiag. Any other page
    ''' throws.
    ''' </summary>
    Public Sub ClickAddToList()
        If currPage = 0 Then
            Dim ordering As Integer = newOrdering
            newOrdering = 0
            newOrderingEnabled = False
            design.AddAttribute(inputText, ordering)
        ElseIf currPage > 0 And currPage <= design.getNumAttributes() Then
            design.AddLevel(currPage - 1, inputText)
        Else
            Throw New Exception("currPage is invalid")
        End If
    End Sub

    ''' <summary>
    ''' From page 0, moves to page 1 once an attribute exists and otherwise stays at 0. From a level
    ''' page, it stays until that attribute has 2 levels, then moves to the next page, or returns -1
    ''' after the last attribute. For example, with 3 attributes, page 3 holding 2 levels returns
    ''' -1.
    ''' </summary>
    Public Function getNextAction() As Integer
        If currPage = 0 Then
            If design.getNumAttributes() > 0 Then
                Return 1
            End If
            Return 0
        ElseIf currPage > 0 And currPage <= design.getNumAttributes() Then
            If design.getNumLevels(currPage - 1) >= 2 Then
                If currPage = design.getNumAttributes() Then
                    Return -1
                End If
                Return currPage + 1
            End If
            Return currPage
        End If
    End Function

    Public Function getPrevAction() As Integer
        ' No lower bound is applied, so page 0 gives -1.
        Return (currPage - 1)
    End Function

    Public Function getContentsSize() As Integer
        If currPage = 0 Then
            Return design.getNumAttributes()
        ElseIf currPage > 0 And currPage <= design.getNumAttributes() Then
            Return design.getNumLevels(currPage - 1)
        End If
    End Function

    ''' <summary>
    ''' Attribute rows get an ordering suffix taken from the sign of the stored code; level rows
    ''' show the name alone.
    ''' </summary>
    Public Function getContent(ByVal idx As Integer) As String
        Dim ret As String = ""
        If currPage = 0 Then
            ret = design.getAttribute(idx)
            If design.getOrdering(idx) < 0 Then
                ret &= " (Decreasing)"
            ElseIf design.getOrdering(idx) > 0 Then
                ret &= " (Increasing)"
            Else
                ret &= " (Unordered)"
            End If
        ElseIf currPage > 0 And currPage <= design.getNumAttributes() Then
            ret = design.getLevels(currPage - 1, idx)
        End If
        Return ret
    End Function

    Public Sub MoveUp(ByVal idx As Integer)
        If currPage = 0 Then
            design.AttributeUp(idx)
        ElseIf currPage > 0 And currPage <= design.getNumAttributes() Then
            design.LevelUp(currPage - 1, idx)
        End If
    End Sub

    Public Sub MoveDown(ByVal idx As Integer)
        If currPage = 0 Then
            design.AttributeDown(idx)
        ElseIf currPage > 0 And currPage <= design.getNumAttributes() Then
            design.LevelDown(currPage - 1, idx)
        End If
    End Sub

    Public Sub Delete(ByVal idx As Integer)
        If currPage = 0 Then
            design.AttributeDelete(idx)
        ElseIf currPage > 0 And currPage <= design.getNumAttributes() Then
            design.LevelDelete(currPage - 1, idx)
        End If
    End Sub

    ''' <summary>
    ''' Throws for any page outside 0 to the attribute count, and the Enabled methods that call it
    ''' throw with it.
    ''' </summary>
    Protected Function getNumItems() As Integer
        If currPage = 0 Then
            Return design.getNumAttributes()
        ElseIf currPage > 0 And currPage <= design.getNumAttributes() Then
            Return design.getNumLevels(currPage - 1)
        End If
        Throw New Exception("currPage is invalid")
    End Function

#End Region

#Region "Ordering"

    Public Function IsOrderingVisible() As Boolean
        If currPage = 0 Then
            Return True
        End If
        Return False
    End Function

    Public Function getOrderingValue(ByVal idx As Integer) As Integer
        If currPage = 0 Then
            Return design.getOrdering(idx)
        End If
        Throw New Exception("Ordering on level page")
    End Function
    Public Sub setOrdering(ByVal attrib As Integer, ByVal ordering As Integer)
        newOrdering = ordering
        ' newOrdering is always updated for the next attribute to be added. With attrib -1, the
        ' design ignores the negative index, so only the pending value changes.
        If attrib > -1 Or AddToListEnabled() Then
            design.setOrdering(attrib, ordering)
        End If
    End Sub

    Public Sub setOrderingEnabled(ByVal attrib As Integer, ByVal enabled As Boolean)
        newOrderingEnabled = enabled
        If attrib > -1 Or AddToListEnabled() Then
            design.setOrderingEnabled(attrib, enabled)
        End If
    End Sub

    Public Function IsOrderingEnabled(ByVal attrib As Integer) As Boolean
        If currPage = 0 Then
            ' -1 stands for the attribute not yet added, so the pending flag answers instead of
            ' the design.
            If attrib = -1 Then
                Return newOrderingEnabled
            End If
            Return design.getOrderingEnabled(attrib)
        End If
    End Function
#End Region


End Class
