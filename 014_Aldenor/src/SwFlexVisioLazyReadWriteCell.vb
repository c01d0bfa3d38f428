''' <summary>
''' Stands for one cell, named by a path on a provider, that is opened only when it is first used
''' and keeps separate cells for reading and writing. Reads resolve the cell once without creating
''' it, and return the caller's default when it does not exist. The first write, or any
''' recalculation call, creates the cell on the provider's own sheet and from then on also serves
''' reads. The second constructor takes both cells ready-made and skips the provider for reads.
''' </summary>
Public Class SwFlexVisioLazyReadWriteCell
    Implements ISwFlexVisioRecalculate
#Region "Свойства"
    Private Property Provider As ISwFlexVisioShapeSheetProvider
    Private Property Path As String
#End Region
#Region "Отложенное открытие"
    ''' <summary>
    ''' A separate flag is needed because a missing cell leaves ReadCell as Nothing; the flag caches
    ''' that result so the search is not repeated on every read.
    ''' </summary>
    Private Property IsReadCellInitialized As Boolean = False
    Private Property ReadCell As SwFlexVisioCell

    Private Sub EnsureInitReadCell()
        If IsReadCellInitialized Then Exit Sub

        ' This is an exact type check, so subclasses of SwFlexVisioShape take the GetDirectCell
        ' branch.
        If Provider.GetType().Equals(GetType(SwFlexVisioShape)) Then
            ReadCell = SwFlexVisioNestedMasterSearch.Search(Path, False, CType(Provider, SwFlexVisioShape))
        Else
            ' False means reading never adds a cell to the sheet.
            ReadCell = Provider.GetDirectCell(Path, False)
        End If
        IsReadCellInitialized = True
    End Sub
#End Region
#Region "Точки входа"
    Public Sub New(ByRef provider As ISwFlexVisioShapeSheetProvider, strPath As String)
        Me.Provider = provider
        Me.Path = strPath
    End Sub
    ''' <summary>
    ''' The read and write cells may be different objects; a write then goes to cellWrite while
    ''' reads keep using cellRead.
    ''' </summary>
    Public Sub New(cellRead As SwFlexVisioCell, cellWrite As SwFlexVisioCell)
        IsReadCellInitialized = True
        ReadCell = cellRead
        WriteCell = cellWrite
    End Sub
#End Region
#Region "Чтение"
    Public Function Exists() As Boolean
        EnsureInitReadCell()
        Return Not (ReadCell Is Nothing)
    End Function
    Public Function GetFormula(Optional strDefault As String = "") As String
        EnsureInitReadCell()
        ' If ReadCell is Nothing the null-conditional call yields Nothing and strDefault is
        ' returned. For the typed getters below, GetInteger(5) on a missing cell gives 5, and on
        ' an existing cell gives the cell's own value.
        Return If(ReadCell?.GetFormula(), strDefault)
    End Function

    Public Function GetString(Optional strDefault As String = "") As String
        EnsureInitReadCell()
        ' Nothing is passed as the cell's own default, so if the cell returns Nothing, strDefault
        ' is used here as well.
        Return If(ReadCell?.GetString(Nothing), strDefault)
    End Function

    Public Function GetBoolean(Optional boolDefault As Boolean = False) As Boolean
        EnsureInitReadCell()
        Return If(ReadCell?.GetBoolean(), boolDefault)
    End Function

    Public Function GetInteger(Optional intDefault As Integer = 0) As Integer
        EnsureInitReadCell()
        Return If(ReadCell?.GetInteger(), intDefault)
    End Function

    Public Function GetDouble(Optional dblDefault As Double = 0) As Double
        EnsureInitReadCell()
        Return If(ReadCell?.GetDouble(), dblDefault)
    End Function

    Public Function GetPt(Optional dblPt As Double = 0) As Double
        EnsureInitReadCell()
        Return If(ReadCell?.GetPt(), dblPt)
    End Function
#End Region
#Region "Запись"
    Private Property WriteCell As SwFlexVisioCell

    Private Sub EnsureInitWriteCell()
        ' The write cell comes from the provider's own sheet with creation on. It replaces
        ' ReadCell, so after the first write, reads see that cell even if the earlier read came
        ' from SwFlexVisioNestedMasterSearch.
        If WriteCell Is Nothing Then
            WriteCell = Provider.GetDirectCell(Path, True)
            ReadCell = WriteCell
            IsReadCellInitialized = True
        End If
    End Sub
    Public Sub SetFormula(strFormula As String, Optional strUnit As String = Nothing, Optional boolGuarded As Boolean = False, Optional boolMarkForRecalculation As Boolean = False)
        EnsureInitWriteCell()
        ' With boolGuarded, "Width*2" is written as "GUARD(Width*2)".
        WriteCell.SetFormula(If(boolGuarded, $"GUARD({strFormula})", strFormula), strUnit, boolMarkForRecalculation)
    End Sub

    Public Sub SetString(strValue As String)
        EnsureInitWriteCell()
        WriteCell.SetString(strValue)
    End Sub

    Public Sub SetBoolean(boolValue As Boolean)
        EnsureInitWriteCell()
        WriteCell.SetBoolean(boolValue)
    End Sub

    Public Sub SetInteger(intValue As Integer)
        EnsureInitWriteCell()
        WriteCell.SetInteger(intValue)
    End Sub

    Public Sub SetDouble(dblValue As Double)
        EnsureInitWriteCell()
        WriteCell.SetDouble(dblValue)
    End Sub

    Public Sub SetPt(dblPt As Double)
        EnsureInitWriteCell()
        WriteCell.SetPt(dblPt)
    End Sub

    Public Sub SetFormulaWithCachedValue(strFormula As String, objCachedValue As Object)
        EnsureInitWriteCell()
        ' Formula and value are set directly, with no unit and no recalculation mark, unlike
        ' SetFormula.
        WriteCell.Formula = strFormula
        ' objCachedValue must not be Nothing. Numbers are written in the invariant culture, as the
        ' document stores them.
        WriteCell.Value = Convert.ToString(objCachedValue, System.Globalization.CultureInfo.InvariantCulture)
    End Sub
#End Region
#Region "Пересчет"
    Public Sub MarkForRecalculation() Implements ISwFlexVisioRecalculate.MarkForRecalculation
        EnsureInitWriteCell()
        ' If the cell is already marked, nothing further is done.
        If WriteCell.IsMarkedForRecalculation() Then Exit Sub
        WriteCell.MarkForRecalculation()
    End Sub

    Public Function IsMarkedForRecalculation() As Boolean Implements ISwFlexVisioRecalculate.IsMarkedForRecalculation
        ' Even this query goes through EnsureInitWriteCell, so asking creates the cell on the
        ' provider's sheet if it is missing.
        EnsureInitWriteCell()
        Return WriteCell.IsMarkedForRecalculation()
    End Function
#End Region
End Class
