' Builds printable bill-of-materials tables for two kinds of bill: one lists steel sections with
' lengths, unit weights and counts, the other lists quantities with their units. Each bill keeps a
' 1-based item array whose slot 0 is unused, so Count is the array's upper bound. GenerateTable
' lays out a header row and item rows through cGrEntTable, formatting values with the
' application's current unit settings. GenerateTableView wraps that single table in a 2D view and
' computes its bounds. Items must be filled from index 1 upward before a table is built.
Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' One line of the steel bill. The constructor sets Number to 1 and leaves MarkID, UnitWt and TotWt
''' at their defaults; GenerateTable does not read TotWt.
''' </summary>
Public Structure sSDBOQItemHRS
    Public SectID As String
    Public Length As Double
    Public Number As Integer
    Public MarkID As String
    Public UnitWt As Double
    Public TotWt As Double
    Public Sub New(ByVal inXSID As String, ByVal inL As Double)
        SectID = inXSID
        Length = inL
        Number = 1
    End Sub
End Structure

Public Structure sSDBOQHRS
    Public IDName As String
    Public Items() As sSDBOQItemHRS
    Public Sub New(ByVal inID As String)
        IDName = inID
        ' Only slot 0 exists, so a new bill counts zero items until the array is grown.
        ReDim Items(0)
    End Sub
    Public Function Count() As Integer
        ' When Items is Nothing, execution falls through and the default 0 is returned.
        If Items Is Nothing = False Then Return Items.GetUpperBound(0)
    End Function

    Public Function GenerateTable() As sTextTable
        ' Unlike Count, this line does not guard against Nothing, so Items must already be
        ' allocated.
        Dim mCount As Integer = Items.GetUpperBound(0)
        ' A bill with no lines is rejected with an exception rather than drawn, and
        ' GenerateTableView passes that exception on.
        If mCount < 1 Then Throw New System.Exception("No Data in BOQ Table")

        Dim nCols As Integer = 8
        Dim mRows As Double
        mRows = mCount * 0.3
        Dim mLenUnit As String
        Dim mUnitWtUnit As String
        Dim mWtUnit As String

        Dim mTextSize As Double = 6
        Dim itemCount As Integer, mLen As String, mTotLen As String
        Dim mUnitWt As String, mLenG As Double, mTotLenG As Double, mTotWt As String, mTotWtG As Double, mNum As String
        Dim ColOffset As Double = 0, DtpOffset As Double = 0
        Dim mLenDec As Boolean = True, mWtPLDec As Boolean = True, mWtDec As Boolean = True
        Dim mDoneString As String = "1111"
        Dim mTable As New cGrEntTable(ColOffset, DtpOffset, mTextSize, mRows, mCount, nCols, mLenDec, mWtPLDec, mWtDec, mDoneString, False)

        mTable.HeaderLines = 1

        ' The unit labels are read once and appended to the header texts, so each heading names
        ' the units used in its column.
        mLenUnit = cApp.WorkUnits.UnitLabel(DataTypes.BOQLength, True)
        mUnitWtUnit = cApp.WorkUnits.UnitLabel(DataTypes.BOQWPerL, True)
        mWtUnit = cApp.WorkUnits.UnitLabel(DataTypes.BOQWeight, True)

        itemCount = 1
        With mTable
            .Caption = "Bill of Materials: " & IDName
            .BorderFormat = New sDrawProperties(Color.Black, 2)
            .DefineColumn(1, 0.6, "Sr. No", HorAlignTypes.Mid)
            .DefineColumn(2, 1.0#, "Group", HorAlignTypes.Left)
            .DefineColumn(3, 1.5, "Section", HorAlignTypes.Mid)
            .DefineColumn(4, 1.0#, "Length", HorAlignTypes.Mid)
            .DefineColumn(5, 1.0#, "Unit Weight", HorAlignTypes.Mid)
            .DefineColumn(6, 1.0#, "Number", HorAlignTypes.Mid)
            .DefineColumn(7, 1.0#, "Total Length", HorAlignTypes.Mid)
            .DefineColumn(8, 1.0#, "Total Weight", HorAlignTypes.Mid)
            ' Row 1 is the taller header row, with height 1.25. Item rows start at 2, which is why
            ' the serial number shown is itemCount - 1.
            .DefineRow(itemCount, 1.25, VerAlignTypes.Mid, _
             "Sr. No.", _
             "Beam Group", "Section", _
              "Length " & mLenUnit, "Unit Weight " & mUnitWtUnit, "Number", "Total Length  " & mLenUnit, "Total Weight  " & _
              mWtUnit)
            .SetRowFormat(itemCount, Color.Black, Color.White, 10, True, False, VerAlignTypes.Mid, False, 0)
            For i As Integer = 1 To mCount
                Dim ID As Integer = i
                itemCount = itemCount + 1
                ' Length and unit weight are each converted from model units and formatted as text
                ' using their own data types.
                mLen = cApp.WorkUnits.ConvertUnitAndFormatNumber(Items(ID).Length, DataTypes.BOQLength)
                mUnitWt = cApp.WorkUnits.ConvertUnitAndFormatNumber(Items(ID).UnitWt, DataTypes.BOQWPerL)
                ' Example: Length 3, Number 4 and UnitWt 10 give a total length of 12 and a total
                ' weight of 120, both in model units before conversion.
                mTotLen = cApp.WorkUnits.ConvertUnitAndFormatNumber(Items(ID).Length * Items(ID).Number, DataTypes.BOQLength)
                ' The same total length is also kept as a number in detailing units.
                mTotLenG = cApp.WorkUnits.ConvertUnitFromModelToDet(Items(ID).Number * Items(ID).Length, DataTypes.BOQLength)
                ' Total weight multiplies UnitWt by the total length in model units, then
                ' converts the result once.
                mTotWt = cApp.WorkUnits.ConvertUnitAndFormatNumber(Items(ID).UnitWt * Items(ID).Length * Items(ID).Number, DataTypes.BOQWeight)
                mNum = cApp.WorkUnits.ConvertUnitAndFormatNumber(mTotLenG, DataTypes.GenNumber)
                With mTable
                    ' Number is written as plain text taken from the item, with no unit
                    ' conversion.
                    .DefineRow(itemCount, 0.5, VerAlignTypes.Mid, _
                     CStr(itemCount - 1), _
                     Items(ID).MarkID, Items(ID).SectID, mLen, mUnitWt, Items(ID).Number.ToString, mTotLen, mTotWt)
                End With
            Next i
        End With
        ' cGrEntTable only builds the table; the returned sTextTable is what the view stores.
        Return mTable.TextTable()
    End Function

    ''' <summary>
    ''' The view caption is hidden because the table already carries a caption with the same bill
    ''' name. Bounds are computed after the entity list is refreshed, so they are taken once the
    ''' table is listed.
    ''' </summary>
    Public Function GenerateTableView() As sView2D
        Dim mView As New sView2D("Bill of Materials: " & IDName)
        mView.Caption.Visible = False
        mView.Tables.Add(GenerateTable)
        mView.UpdateEntitiesList()
        mView.ComputeBounds()
        Return mView
    End Function

End Structure

''' <summary>
''' One line of the quantity bill: category, description, quantity and unit text, stored as given.
''' </summary>
Public Structure sSDBOQItemRC
    Public CatID As String
    Public Desc As String
    Public Qty As Double
    Public Units As String
    Public Sub New(ByVal inCategory As String, ByVal inDesc As String, ByVal inQty As Double, ByVal inUnits As String)
        CatID = inCategory
        Desc = inDesc
        Qty = inQty
        Units = inUnits
    End Sub
End Structure

Public Structure sSDBOQRC
    Public IDName As String
    Public Items() As sSDBOQItemRC
    Public Sub New(ByVal inID As String)
        IDName = inID
        ReDim Items(0)
    End Sub

    Public Function Count() As Integer
        If Items Is Nothing = False Then Return Items.GetUpperBound(0)
    End Function

    Public Function GenerateTable() As sTextTable
        ' As in the steel bill, Items must be allocated, because the bound is read directly.
        Dim mCount As Integer = Items.GetUpperBound(0)
        Dim nCols As Integer = 8
        Dim mRows As Double
        mRows = mCount * 0.3

        Dim mTextSize As Double = 6
        Dim itemCount As Integer
        Dim mTotLenG As Double
        Dim ColOffset As Double = 0, DtpOffset As Double = 0
        Dim mLenDec As Boolean = True, mWtPLDec As Boolean = True, mWtDec As Boolean = True
        Dim mDoneString As String = "1111"

        Dim mTable As New cGrEntTable(ColOffset, DtpOffset, mTextSize, mRows, mCount, nCols, mLenDec, mWtPLDec, mWtDec, mDoneString, False)

        ' Unlike the steel bill, an empty bill is not an error: the table is returned without a
        ' caption, columns or header row.
        If mCount > 0 Then
            mTable.HeaderLines = 1

            itemCount = 1
            With mTable
                .Caption = "Bill of Materials: " & IDName
                .BorderFormat = New sDrawProperties(Color.Black, 2)
                ' Four columns are defined even though the table is created with eight; the header
                ' row fills the four extra cells with empty text.
                .DefineColumn(1, 0.6, "Sr. No", HorAlignTypes.Mid)
                .DefineColumn(2, 1.0#, "Item", HorAlignTypes.Left)
                .DefineColumn(3, 1.5, "Quantity", HorAlignTypes.Mid)
                .DefineColumn(4, 1.0#, "Units", HorAlignTypes.Mid)
                .DefineRow(itemCount, 1.0#, VerAlignTypes.Mid, _
                 "Sr. No.", _
                 "Item", "Quantity", _
                  "Units", "", "", "", "")
                .SetRowFormat(itemCount, Color.Black, Color.White, 10, True, False, VerAlignTypes.Mid, False, 0)
                For i As Integer = 1 To mCount
                    Dim ID As Integer = i

                    itemCount = itemCount + 1

                Next i
            End With
        End If

        Return mTable.TextTable()
    End Function

    ''' <summary>
    ''' Follows the same steps as the steel bill view, with one table per view and the view caption
    ''' hidden.
    ''' </summary>
    Public Function GenerateTableView() As sView2D
        Dim mView As New sView2D("Bill of Materials: " & IDName)
        mView.Caption.Visible = False
        mView.Tables.Add(GenerateTable)
        mView.UpdateEntitiesList()
        mView.ComputeBounds()
        Return mView
    End Function

End Structure
