Imports Microsoft.Office.Interop.Visio
Imports Microsoft.Office.Interop

Namespace Aldenor.Office
''' <summary>
''' Functions that deal with Visio stencils
''' </summary>
''' <remarks></remarks>
Public Class SwVisioStencil

  ''' <summary>
  ''' Find a master of a stencil by its name (case insensitive)
  ''' </summary>
  ''' <param name="visStencil">a visio stencil</param>
  ''' <param name="strName">name of the master</param>
  ''' <returns>visio master or nothing</returns>
  Public Shared Function FindMasterByName(ByVal visStencil As Visio.Document, ByVal strName As String) As Visio.Master
    '-----------------------------------------------------------------------------------------------------------------
    For Each visMaster As Visio.Master In visStencil.Masters
      ' Both sides are lowercased, so "Box" matches "box". The first match in collection order
      ' wins, and exceptions are not caught here.
      If visMaster.Name.ToLower() = strName.ToLower() Then Return visMaster
    Next

    Return Nothing

  End Function

  ''' <summary>
  ''' Find a master of a stencil by the value of a cell of its first shape
  ''' </summary>
  ''' <param name="visStencil">a visio stencil</param>
  ''' <param name="strCellID">name of the cell</param>
  ''' <param name="strCellValue">value of the cell</param>
  ''' <returns>visio master or nothing</returns>
  Public Shared Function FindMasterByCellValue(ByVal visStencil As Visio.Document, ByVal strCellID As String, ByVal strCellValue As String) As Visio.Master
    '-----------------------------------------------------------------------------------------------------------------
    Try
      ' A master whose first shape or cell cannot be read is skipped; any other exception
      ' stops the whole search and returns Nothing.
      For Each visMaster As Visio.Master In visStencil.Masters
        Try
          ' Only the first shape of each master is checked. Shapes is indexed from 1.
          Dim visShape As Visio.Shape = visMaster.Shapes(1)
          ' Unlike FindMasterByName, this comparison is case sensitive.
          If SwVisioShape.GetCellStringValue(visShape, strCellID) = strCellValue Then Return visMaster
        Catch
        End Try
      Next
    Catch ex As Exception

    End Try

    Return Nothing

  End Function

End Class
End Namespace
