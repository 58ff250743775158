' Loads one borehole's log data from a stored procedure that returns several result sets in a
' fixed order: borehole header, core, stratigraphy, recovery, geology, assay and survey. Each set
' goes into its own list while depth lengths are summed and capped mineral maximums are tracked.
' The lists are then merged into rows, one for each sub-interval between consecutive distinct
' depth boundaries. Each data item has a Page and a Rect for page layout: To_Next_Page moves items
' onto later pages, and Remove_Clones later removes the blank placeholder rows that this creates.
' Loading happens once, in the constructor; later edits to the lists do not recompute the lengths,
' counts or merged rows.
Imports System.Data.SqlClient
Imports System.Drawing

Public Class Borehole_Data
#Region "Members"
    ''' <summary>
    ''' Set True when the connection cannot be opened or the first result set is empty;
    ''' Merge_Profiles returns at once when it is True.
    ''' </summary>
    Private _isEmpty As Boolean = False
    ''' <summary>
    ''' Sum of (Core_To - Core_From) over all core rows; FullLength and Core_Length both return it.
    ''' The other Double lengths are summed the same way from their own result sets.
    ''' </summary>
    Private _core_length As Double = 0
    Private _strat_length As Double = 0
    Private _assay_length As Double = 0
    Private _geology_length As Double = 0
    Private _recovery_length As Double = 0
    ''' <summary>
    ''' Number of survey rows read, except that a lone placeholder survey row gives 0.
    ''' </summary>
    Private _survey_length As Integer = 0
    ''' <summary>
    ''' Running maximums start at 0 and are capped at Database.Mineral_Max; a metal with no non-null
    ''' assay values stays 0.
    ''' </summary>
    Private _silver_max As Double = 0
    Private _gold_max As Double = 0
    Private _copper_max As Double = 0
    Private _uranium_max As Double = 0

    ''' <summary>
    ''' Header rows from the first result set; Merge_Profiles copies the identity, collar and
    ''' logging fields of Item(0) into every merged row.
    ''' </summary>
    Private _borehole_data As New List(Of Borehole_Item)
    ''' <summary>
    ''' Count of header rows read, kept separately from _borehole_data.Count.
    ''' </summary>
    Private _borehole_length As Integer = 0
    Private _core_data As New List(Of Core_Item)
    Private _assay_data As New List(Of Assay_Item)
    Private _geology_data As New List(Of Geology_Item)
    Private _stratigraphy_data As New List(Of Stratigraphy_Item)
    Private _survey_data As New List(Of Survey_Item)
    Private _recovery_data As New List(Of Recovery_Item)

    ''' <summary>
    ''' Exposed through properties; PopulateMembers replaces _lithology_images with a new list after
    ''' loading.
    ''' </summary>
    Private _lithology_images As New Lithology_Image_List
    Private _stratigraphy_images As New Stratigraphy_Image_List
#End Region


#Region "Properties"
    ''' <summary>
    ''' True when the connection could not be opened or the first result set had no rows.
    ''' </summary>
    Public ReadOnly Property IsEmpty
        Get
            Return _isEmpty
        End Get
    End Property

    ''' <summary>
    ''' Returns the summed core length, the same value as Core_Length.
    ''' </summary>
    Public ReadOnly Property FullLength
        Get
            Return _core_length
        End Get
    End Property

    Public ReadOnly Property GoldMax
        Get
            Return _gold_max
        End Get
    End Property

    Public ReadOnly Property CopperMax
        Get
            Return _copper_max
        End Get
    End Property

    Public ReadOnly Property SilverMax
        Get
            Return _silver_max
        End Get
    End Property

    Public ReadOnly Property UraniumMax
        Get
            Return _uranium_max
        End Get
    End Property

    Public ReadOnly Property Borehole_Data() As List(Of Borehole_Item)
        Get
            Return _borehole_data
        End Get
    End Property

    Public ReadOnly Property Borehole_Length As Integer
        Get
            Return _borehole_length
        End Get

    End Property

    Public ReadOnly Property Core_Length As Double
        Get
            Return _core_length
        End Get
    End Property

    Public ReadOnly Property Geology_Length As Double
        Get
            Return _geology_length
        End Get
    End Property

    Public ReadOnly Property Assay_Length As Double
        Get
            Return _assay_length
        End Get
    End Property

    Public ReadOnly Property Recovery_Length As Double
        Get
            Return _recovery_length
        End Get
    End Property

    Public ReadOnly Property Stratigraphy_Length As Double
        Get
            Return _strat_length
        End Get
    End Property        

    Public ReadOnly Property Survey_Length As Integer
        Get
            Return _survey_length
        End Get

    End Property

    ''' <summary>
    ''' Counts only the rows added by Merge_Profiles; inserts and removals made later on Merged_Data
    ''' do not change it.
    ''' </summary>
    Public ReadOnly Property Merged_Length As Integer
        Get
            Return _merged_length
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list, so Remove_Clones, To_Next_Page and any caller's edits act directly on
    ''' the stored rows.
    ''' </summary>
    Public ReadOnly Property Merged_Data As List(Of Merged_Item)
        Get
            Return _merged_data
        End Get
    End Property

    Public ReadOnly Property Lithology_Images As Lithology_Image_List
        Get
            Return _lithology_images
        End Get
    End Property

    Public ReadOnly Property Stratigraphy_Images As Stratigraphy_Image_List
        Get
            Return _stratigraphy_images
        End Get
    End Property

#Region "Getters/Setters - Borehole_Data"

#Region "Data Property Core_Data"
    '*********************************************************************************
    '* Core_Data Getter within the property procedure
    '*********************************************************************************
    Public Property Core_Data() As List(Of Core_Item)
        Get
            Return _core_data
        End Get

        Set(ByVal value As List(Of Core_Item))
            ' Replacing the list does not recompute _core_length or the merged rows.
            _core_data = value
        End Set
    End Property


    '*********************************************************************************
    '* Core_Data_Item_Page - Page
    '*********************************************************************************
    Default Public Property Core_Data_Item_Page(ByVal Index As Integer) As Integer
        Get
            Return _core_data.Item(Index).Page
        End Get

        Set(ByVal value As Integer)
            _core_data.Item(Index).Page = value
        End Set
    End Property


    '*********************************************************************************
    '* Core_Data_Item_Rect - Rectangle
    '*********************************************************************************
    Public Property Core_Data_Item_Rect(ByVal Index As Integer) As Rectangle
        Get
            Return _core_data.Item(Index).Rect
        End Get

        Set(ByVal value As Rectangle)
            ' Writes the layout rectangle of one core item in place; the Geology, Assay, Recovery
            ' and Stratigraphy Page and Rect properties below work the same way on their own
            ' lists.
            _core_data.Item(Index).Rect = value
        End Set
    End Property
#End Region

#Region "Data Property Geology_Data"
    '*********************************************************************************
    '* Geology_Data Getter within the property procedure
    '*********************************************************************************
    Public Property Geology_Data() As List(Of Geology_Item)
        Get
            Return _geology_data
        End Get

        Set(ByVal value As List(Of Geology_Item))
            _geology_data = value
        End Set
    End Property


    '*********************************************************************************
    '* Geology_Data_Item_Page - Page
    '*********************************************************************************
    Public Property Geology_Data_Item_Page(ByVal Index As Integer) As Integer
        Get
            Return _geology_data.Item(Index).Page
        End Get

        Set(ByVal value As Integer)
            _geology_data.Item(Index).Page = value
        End Set
    End Property


    '*********************************************************************************
    '* Geology_Data_Item_Rect - Rectangle
    '*********************************************************************************
    Public Property Geology_Data_Item_Rect(ByVal Index As Integer) As Rectangle
        Get
            Return _geology_data.Item(Index).Rect
        End Get

        Set(ByVal value As Rectangle)
            _geology_data.Item(Index).Rect = value
        End Set
    End Property
#End Region

#Region "Data Property Assay_Data"
    '*********************************************************************************
    '* Assay_Data Getter within the property procedure
    '*********************************************************************************
    Public Property Assay_Data() As List(Of Assay_Item)
        Get
            Return _assay_data
        End Get

        Set(ByVal value As List(Of Assay_Item))
            _assay_data = value
        End Set
    End Property


    '*********************************************************************************
    '* Assay_Data_Item_Page - Page
    '*********************************************************************************

    Public Property Assay_Data_Item_Page(ByVal Index As Integer) As Integer
        Get
            Return _assay_data.Item(Index).Page
        End Get

        Set(ByVal value As Integer)
            _assay_data.Item(Index).Page = value
        End Set
    End Property


    '*********************************************************************************
    '* Assay_Data_Item_Rect - Rectangle
    '*********************************************************************************
    Public Property Assay_Data_Item_Rect(ByVal Index As Integer) As Rectangle
        Get
            Return _assay_data.Item(Index).Rect
        End Get

        Set(ByVal value As Rectangle)
            _assay_data.Item(Index).Rect = value
        End Set
    End Property
#End Region

#Region "Data Property Recovery_Data"
    '*********************************************************************************
    '* Recovery_Data Getter within the property procedure
    '*********************************************************************************
    Public Property Recovery_Data() As List(Of Recovery_Item)
        Get
            Return _recovery_data
        End Get

        Set(ByVal value As List(Of Recovery_Item))
            _recovery_data = value
        End Set
    End Property


    '*********************************************************************************
    '* Recovery_Data_Item_Page - Page
    '*********************************************************************************
    Public Property Recovery_Data_Item_Page(ByVal Index As Integer) As Integer
        Get
            Return _recovery_data.Item(Index).Page
        End Get

        Set(ByVal value As Integer)
            _recovery_data.Item(Index).Page = value
        End Set
    End Property


    '*********************************************************************************
    '* Recovery_Data_Item_Rect - Rectangle
    '*********************************************************************************
    Public Property Recovery_Data_Item_Rect(ByVal Index As Integer) As Rectangle
        Get
            Return _recovery_data.Item(Index).Rect
        End Get

        Set(ByVal value As Rectangle)
            _recovery_data.Item(Index).Rect = value
        End Set
    End Property
#End Region

#Region "Data Property Stratigraphy_Data"
    '*********************************************************************************
    '* Stratigraphy_Data Getter within the property procedure
    '*********************************************************************************
    Public Property Stratigraphy_Data() As List(Of Stratigraphy_Item)
        Get
            Return _stratigraphy_data
        End Get

        Set(ByVal value As List(Of Stratigraphy_Item))
            _stratigraphy_data = value
        End Set
    End Property


    '*********************************************************************************
    '* Stratigraphy_Data_Item_Page - Page
    '*********************************************************************************
    Public Property Stratigraphy_Data_Item_Page(ByVal Index As Integer) As Integer
        Get
            Return _stratigraphy_data.Item(Index).Page
        End Get

        Set(ByVal value As Integer)
            _stratigraphy_data.Item(Index).Page = value
        End Set
    End Property

    '*********************************************************************************
    '* Stratigraphy_Data_Item_Rect - Rectangle
    '*********************************************************************************
    Public Property Stratigraphy_Data_Item_Rect(ByVal Index As Integer) As Rectangle
        Get
            Return _stratigraphy_data.Item(Index).Rect
        End Get

        Set(ByVal value As Rectangle)
            _stratigraphy_data.Item(Index).Rect = value
        End Set
    End Property
#End Region

#Region "Data Property Survey_Data"
    '*********************************************************************************
    '* Survey_Data Getter within the property procedure
    '*********************************************************************************
    Public Property Survey_Data() As List(Of Survey_Item)
        Get
            Return _survey_data
        End Get

        Set(ByVal value As List(Of Survey_Item))
            _survey_data = value
        End Set
    End Property
#End Region

#End Region
#End Region


#Region "View Data"
    ''' <summary>
    ''' Queries the database for one borehole; when it cannot connect, the object is left empty
    ''' rather than throwing.
    ''' </summary>
    Public Sub New(ByVal Borehole_ID As String)
        Retrieve_Data(Borehole_ID)
    End Sub


    ''' <summary>
    ''' Reads from a reader positioned before the header result set. When the reader has rows,
    ''' PopulateMembers consumes every result set and closes it.
    ''' </summary>
    Public Sub New(ByVal Data_Reader As SqlDataReader)
        PopulateMembers(Data_Reader)
    End Sub


    ''' <summary>
    ''' Opens a connection, runs the log sheet procedure, and passes the reader to PopulateMembers.
    ''' </summary>
    Private Sub Retrieve_Data(ByVal Borehole_ID As String)
        ' Create the connection
        Dim objCN As SqlConnection = New SqlConnection(Database.Connection())
        ' If the connection cannot be opened, the constructor returns with all lists empty and
        ' IsEmpty True.
        Try
            objCN.Open()
        Catch objException As Exception
            _isEmpty = True
            Return  '  Unable to connect
        End Try

        ' Create the command object
        Dim dtr As SqlDataReader
        Dim objCMD As SqlCommand = objCN.CreateCommand()
        objCMD.CommandType = CommandType.StoredProcedure
        objCMD.CommandText = "[spGetBoreHoleData_Logsheet]"
        objCMD.Parameters.AddWithValue("@Borehole_ID", Borehole_ID)
        ' The debug flag is passed as the string "0", which the database converts to the type of
        ' the parameter.
        objCMD.Parameters.AddWithValue("@DEBUG", "0")

        ' The Finally block closes the connection even when ExecuteReader or PopulateMembers
        ' throws; the exception still reaches the caller.
        Try
            'Retrieve data from database
            dtr = objCMD.ExecuteReader()

            PopulateMembers(dtr)
        Finally
            objCN.Close()
        End Try

    End Sub


    Private Sub PopulateMembers(ByVal dr As SqlDataReader)
        Dim surveyrows As Integer
        ' HasRows checks only the first result set, so with no header rows none of the later sets
        ' are read and nothing is merged.
        If Not dr.HasRows() Then
            _isEmpty = True
        Else

            'Borehole
            While dr.Read
                _borehole_data.Add(New Borehole_Item(dr))
                _borehole_length += 1
            End While

            'Core
            dr.NextResult()
            While dr.Read
                _core_data.Add(New Core_Item(dr))
                ' The subtraction is late-bound on the column values, so a row from 10 to 12.5
                ' adds 2.5. A DBNull in either column throws here.
                _core_length += dr("Core_To") - dr("Core_From")
            End While


            'Stratigraphy
            dr.NextResult()
            While dr.Read
                _stratigraphy_data.Add(New Stratigraphy_Item(dr))
                _strat_length += dr("Strat_To") - dr("Strat_From")
            End While


            'Recovery
            dr.NextResult()
            While dr.Read
                _recovery_data.Add(New Recovery_Item(dr))
                _recovery_length += dr("Recovery_To") - dr("Recovery_From")
            End While


            'Geology
            dr.NextResult()
            While dr.Read
                _geology_data.Add(New Geology_Item(dr))
                _geology_length += dr("Geology_To") - dr("Geology_From")
            End While


            'Assay
            dr.NextResult()
            While dr.Read
                _assay_data.Add(New Assay_Item(dr))
                _assay_length += dr("Assay_To") - dr("Assay_From")

                ' Null values are skipped. A value replaces the maximum only when it is larger
                ' than the current maximum, and a value at or above Mineral_Max stores
                ' Mineral_Max. For example, if the cap were 50, values 5, 80 and 20 would leave
                ' 50.
                If dr("Copper") IsNot DBNull.Value Then
                    If _copper_max < Convert.ToDouble(dr("Copper")) Then
                        If Database.Mineral_Max > dr("Copper") Then
                            _copper_max = dr("Copper")
                        Else
                            _copper_max = Database.Mineral_Max
                        End If
                    End If
                End If

                If dr("Silver") IsNot DBNull.Value Then
                    If _silver_max < Convert.ToDouble(dr("Silver")) Then
                        If Database.Mineral_Max > dr("Silver") Then
                            _silver_max = dr("Silver")
                        Else
                            _silver_max = Database.Mineral_Max
                        End If
                    End If
                End If

                If dr("Gold") IsNot DBNull.Value Then
                    If _gold_max < Convert.ToDouble(dr("Gold")) Then
                        If Database.Mineral_Max > dr("Gold") Then
                            _gold_max = dr("Gold")
                        Else
                            _gold_max = Database.Mineral_Max
                        End If
                    End If
                End If

                If dr("Uranium") IsNot DBNull.Value Then
                    If _uranium_max < Convert.ToDouble(dr("Uranium")) Then
                        If Database.Mineral_Max > dr("Uranium") Then
                            _uranium_max = dr("Uranium")
                        Else
                            _uranium_max = Database.Mineral_Max
                        End If
                    End If
                End If
            End While ' Assay


            'Survey
            dr.NextResult()

            ' Counts the survey rows so that the placeholder check below can tell a single empty
            ' row apart from real survey data.
            surveyrows = 0

            While dr.Read
                _survey_data.Add(New Survey_Item(dr))
                surveyrows += 1
            End While


            ' A lone survey row with an empty Depth and a zero Dip gives Survey_Length 0, although
            ' the row stays in Survey_Data.
            If surveyrows = 1 AndAlso _survey_data(0).Depth = "" And _survey_data(0).Dip = 0 Then
                _survey_length = 0
            Else
                _survey_length = surveyrows
            End If

            ' We've finished getting all of the required data so close the data reader.
            dr.Close()

            _lithology_images = New Lithology_Image_List

            ' Runs last, because it needs every interval list and the header row to be filled.
            Merge_Profiles()
        End If

    End Sub
#End Region

#Region "Insert_Data"
    ''' <summary>
    ''' Index may range from 0 to Count. Inserting does not change the summed lengths or counts, and
    ''' the same holds for the other Insert methods.
    ''' </summary>
    Public Sub Insert_Core_Item(ByVal Index As Integer, ByVal CoreItem As Core_Item)
        _core_data.Insert(Index, CoreItem)
    End Sub

    Public Sub Insert_Assay_Item(ByVal Index As Integer, ByVal AssayItem As Assay_Item)
        _assay_data.Insert(Index, AssayItem)
    End Sub

    Public Sub Insert_Geology_Item(ByVal Index As Integer, ByVal GeologyItem As Geology_Item)
        _geology_data.Insert(Index, GeologyItem)
    End Sub

    Public Sub Insert_Recovery_Item(ByVal Index As Integer, ByVal RecoveryItem As Recovery_Item)
        _recovery_data.Insert(Index, RecoveryItem)
    End Sub

    Public Sub Insert_Stratigraphy_Item(ByVal Index As Integer, ByVal StratigraphyItem As Stratigraphy_Item)
        _stratigraphy_data.Insert(Index, StratigraphyItem)
    End Sub

    ''' <summary>
    ''' Unlike the other inserts, this one is used internally by To_Next_Page to place a blank clone
    ''' ahead of a row.
    ''' </summary>
    Public Sub Insert_Merged_Item(ByVal Index As Integer, ByVal MergedItem As Merged_Item)
        _merged_data.Insert(Index, MergedItem)
    End Sub

    Public Sub Insert_Survey_Item(ByVal Index As Integer, ByVal SurveyItem As Survey_Item)
        _survey_data.Insert(Index, SurveyItem)
    End Sub

#End Region

#Region "Update Data"

    ''' <summary>
    ''' Walks backward, so each RemoveAt shifts only rows that have already been visited. With
    ''' remove_blanks True, both cloned and blank rows go; with False, only cloned rows that are not
    ''' blank go, and blank placeholders stay.
    ''' </summary>
    Public Sub Remove_Clones(Optional ByVal remove_blanks As Boolean = True)
        ' Loop through the merged data
        For i As Integer = Merged_Data.Count - 1 To 0 Step -1
            ' Get the current merged data item
            Dim MergedDataItem As Merged_Item = Merged_Data(i)

            ' Remove cloned items
            If remove_blanks Then
                If MergedDataItem.Cloned Or MergedDataItem.Blank Then
                    Merged_Data.RemoveAt(i)
                End If
            Else
                If MergedDataItem.Cloned And MergedDataItem.Blank = False Then
                    Merged_Data.RemoveAt(i)
                End If
            End If


        Next
    End Sub

    ''' <summary>
    ''' Pushes data onto the next page. For merged rows, only one row moves, and a blank placeholder
    ''' keeps its old page position. For every other type, each item from index to the end of its
    ''' list gets Page + 1. A Type that matches no case changes nothing.
    ''' </summary>
    Public Sub To_Next_Page(ByVal index As Integer, ByVal Type As String)
        Select Case Type
            Case "Merged"
                ' If the row at index is already a clone, it becomes a blank placeholder and the
                ' row after it moves down a page; that row must exist or Item(index + 1) throws.
                If Merged_Data(index).Cloned Then
                    Merged_Data.Item(index).Blank = True
                    Merged_Data.Item(index).Cloned = False
                    Merged_Data.Item(index + 1).Page += 1
                Else
                    ' Otherwise a blank copy, with the same page and rect, is inserted at index.
                    ' The original moves to index + 1 and gets Page + 1. For example, pages
                    ' [1,1,1] with index 1 become [1,1,2,1].
                    Dim clonedItem As Merged_Item = Merged_Item.Clone(Merged_Data.Item(index))
                    clonedItem.Blank = True
                    clonedItem.Page = Merged_Data.Item(index).Page
                    clonedItem.Rect = Merged_Data.Item(index).Rect
                    Insert_Merged_Item(index, clonedItem)
                    Merged_Data.Item(index + 1).Page += 1
                End If

            Case "Assay"
                For i As Integer = index To Assay_Data.Count - 1
                    Assay_Data.Item(i).Page += 1
                Next
            Case "Core"
                For i As Integer = index To Core_Data.Count - 1
                    Core_Data.Item(i).Page += 1
                Next
            Case "Geology"
                For i As Integer = index To Geology_Data.Count - 1
                    Geology_Data.Item(i).Page += 1
                Next
            Case "Recovery"
                For i As Integer = index To Recovery_Data.Count - 1
                    Recovery_Data.Item(i).Page += 1
                Next
            Case "Stratigraphy"
                For i As Integer = index To Stratigraphy_Data.Count - 1
                    Stratigraphy_Data.Item(i).Page += 1
                Next
        End Select
    End Sub


#End Region

#Region "Composite Data"
    ''' <summary>
    ''' The capacity of 20000 only reserves space up front; the list can still grow past it.
    ''' </summary>
    Private _merged_data As New List(Of Merged_Item)(20000)
    Private _merged_length As Integer = 0
    ''' <summary>
    ''' Builds the composite rows. It gathers every distinct From and To depth of the five interval
    ''' lists, sorts them, and for each pair of neighbouring depths picks one item of each type that
    ''' starts in that span. Survey data is not part of the merge.
    ''' </summary>
    Private Sub Merge_Profiles()
        If _isEmpty Then
            Return
        End If

        ' Each flag is True when the current sub-interval got an empty placeholder for that type;
        ' a row is added only if at least one flag is False.
        Dim assay_temp As Boolean = False
        Dim core_temp As Boolean = False
        Dim geology_temp As Boolean = False
        Dim recovery_temp As Boolean = False
        Dim stratigraphy_temp As Boolean = False


        ' Distinct boundary depths. Values are converted to Single before the Contains check, so
        ' two depths that round to the same Single are stored once.
        Dim list = New List(Of Single)()


        For Each data As Assay_Item In _assay_data
            If Not list.Contains(CType(data.Assay_From, Single)) Then
                list.Add(CType(data.Assay_From, Single))
            End If

            If Not list.Contains(CType(data.Assay_To, Single)) Then
                list.Add(CType(data.Assay_To, Single))
            End If
        Next

        For Each data As Core_Item In _core_data
            If Not list.Contains(CType(data.Core_From, Single)) Then
                list.Add(CType(data.Core_From, Single))
            End If

            If Not list.Contains(CType(data.Core_To, Single)) Then
                list.Add(CType(data.Core_To, Single))
            End If
        Next


        For Each data As Geology_Item In _geology_data
            If Not list.Contains(CType(data.Geology_From, Single)) Then
                list.Add(CType(data.Geology_From, Single))
            End If

            If Not list.Contains(CType(data.Geology_To, Single)) Then
                list.Add(CType(data.Geology_To, Single))
            End If
        Next


        For Each data As Recovery_Item In _recovery_data
            If Not list.Contains(CType(data.Recovery_From, Single)) Then
                list.Add(CType(data.Recovery_From, Single))
            End If

            If Not list.Contains(CType(data.Recovery_To, Single)) Then
                list.Add(CType(data.Recovery_To, Single))
            End If
        Next

        For Each data As Stratigraphy_Item In _stratigraphy_data
            If Not list.Contains(CType(data.Strat_From, Single)) Then
                list.Add(CType(data.Strat_From, Single))
            End If

            If Not list.Contains(CType(data.Strat_To, Single)) Then
                list.Add(CType(data.Strat_To, Single))
            End If
        Next

        ' Ascending order is what makes each pair of neighbours a sub-interval. For example,
        ' boundaries 0, 2, 3 and 10 give 0-2, 2-3 and 3-10.
        list.Sort()


        Dim assay As Assay_Item
        Dim core As Core_Item
        Dim geology As Geology_Item
        Dim recovery As Recovery_Item
        Dim stratigraphy As Stratigraphy_Item

        ' IndexOf finds the current boundary's position, which works because the list holds no
        ' duplicates; the last boundary only ends the final span and starts none.
        For Each interval In list
            If list.IndexOf(interval) + 1 = list.Count Then
                Exit For
            End If

            Dim from As Single = interval
            ' The next larger boundary becomes the exclusive upper end of this sub-interval.
            Dim _to As Single = list.Item(list.IndexOf(interval) + 1)
            Dim found As Boolean = False

            ' An item matches when its From lies in [from, _to). An item that spans several
            ' sub-intervals matches only the one it starts in. When several items start in the
            ' same span, the last one in list order is kept.
            For Each data As Assay_Item In _assay_data
                If CType(data.Assay_From, Single) >= from And CType(data.Assay_From, Single) < _to Then
                    found = True
                    assay_temp = False
                    assay = data

                End If
            Next


            ' No matching assay item means the row carries an empty Assay_Item for this span; the
            ' blocks for the other four types follow the same pattern.
            If Not found Then
                assay = New Assay_Item
                assay_temp = True
            End If

            ' Reset for each type, so that one type's match does not count as another's.
            found = False

            For Each data As Core_Item In _core_data
                If CType(data.Core_From, Single) >= from And CType(data.Core_From, Single) < _to Then
                    found = True
                    core_temp = False
                    core = data

                End If
            Next


            If Not found Then
                core = New Core_Item
                core_temp = True
            End If

            found = False

            For Each data As Geology_Item In _geology_data
                If CType(data.Geology_From, Single) >= from And CType(data.Geology_From, Single) < _to Then
                    found = True
                    geology_temp = False
                    geology = data

                End If
            Next


            If Not found Then
                geology = New Geology_Item
                geology_temp = True
            End If


            found = False

            For Each data As Recovery_Item In _recovery_data
                If CType(data.Recovery_From, Single) >= from And CType(data.Recovery_From, Single) < _to Then
                    found = True
                    recovery_temp = False
                    recovery = data

                End If
            Next


            If Not found Then
                recovery = New Recovery_Item
                recovery_temp = True
            End If


            found = False

            For Each data As Stratigraphy_Item In _stratigraphy_data
                If CType(data.Strat_From, Single) >= from And CType(data.Strat_From, Single) < _to Then
                    found = True
                    stratigraphy_temp = False
                    stratigraphy = data

                End If
            Next


            If Not found Then
                stratigraphy = New Stratigraphy_Item
                stratigraphy_temp = True
            End If

            ' A sub-interval in which no record of any type starts gives no row, and the merge
            ' goes on to the next one. With core 0-10 and assay 2-3, the rows are 0-2 and 2-3,
            ' since nothing starts in 3-10.
            If assay_temp And core_temp And geology_temp And recovery_temp And stratigraphy_temp Then
                Continue For
            Else

                ' Item(0) always exists here, because merging only runs when the first (header)
                ' result set had rows.
                _merged_data.Add(Merged_Item.Generate(_borehole_data.Item(0).Borehole_Id, _
                                                      _borehole_data.Item(0).Surface_Borehole, _
                                                      _borehole_data.Item(0).Xcollar, _
                                                      _borehole_data.Item(0).Ycollar, _
                                                      _borehole_data.Item(0).Zcollar, _
                                                      from, _
                                                      _to, _
                                                      _borehole_data.Item(0).Farm, _
                                                      _borehole_data.Item(0).Drilling_Company, _
                                                      _borehole_data.Item(0).Logged_By, _
                                                      assay, _
                                                      core, _
                                                      geology, _
                                                      recovery, _
                                                      stratigraphy))
                ' Kept in step with each Add, so it equals the row count straight after merging.
                _merged_length += 1
            End If
        Next


    End Sub

#End Region

End Class

Public Module BoreholeDataExtentions
    ''' <summary>
    ''' Extension on any IDataReader. It filters the rows of the schema table to those whose
    ''' ColumnName equals fieldName and reports whether any remain, meaning the current result set
    ''' has that column.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function FieldExists(ByVal data_reader As System.Data.IDataReader, ByVal fieldName As String) As Boolean
        data_reader.GetSchemaTable().DefaultView.RowFilter = String.Format("ColumnName= '{0}'", fieldName)
        Return (data_reader.GetSchemaTable().DefaultView.Count > 0)
    End Function
End Module
