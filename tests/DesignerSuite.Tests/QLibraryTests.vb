' Exercises QLibrary, which loads classes and their typed properties from XML, resolves them by
' full or local name, and saves them into index tables. LoadLibrary wraps the given class elements
' in a qlibrary root named 'parts', version 3, in the SwQLibrary.xsd namespace, writes it to a
' unique temp file and returns what LoadFromXmlFile gives. A failed load comes back as Nothing,
' with the reason in strError.
Imports System.IO
Imports Aldenor.DbManager
Imports Aldenor.Types
Imports Xunit

Public Class QLibraryTests
  Private Shared Function LoadLibrary(strClasses As String, ByRef strError As String) As QLibrary
    Dim strFile As String = Path.Combine(Path.GetTempPath(), "SwQLibrary-" & Guid.NewGuid.ToString & ".xml")
    File.WriteAllText(strFile, "<qlibrary xmlns=""SwQLibrary.xsd"" name=""parts"" version=""3""><classes>" & strClasses & "</classes></qlibrary>")
    Return QLibrary.LoadFromXmlFile(strFile, "SwQLibrary.xsd", strError)
  End Function

  <Fact>
  Public Sub FindsPropertiesByClassListInheritanceAndPrefix()
    Dim strError As String = ""
    Dim qlib As QLibrary = LoadLibrary(
      "<class name=""Database.Part""><properties><property name=""Description"" type=""string"" caption=""Description"" /></properties></class>" &
      "<class name=""Database.Part.Valve"" inherits=""Database.Part""><properties><property name=""Cv"" type=""double"" caption=""Flow Coefficient"" /></properties></class>", strError)
    Assert.Equal("", strError)
    Assert.Equal("parts", qlib.LibraryName)
    Assert.Equal(3, qlib.Version)
    ' A valve inherits Description from its base class.
    Assert.Equal("Description", qlib.GetPropertyByFullName(New String() {"Database.Part.Valve"}, "Description").Caption)
    ' Cv is declared only on Database.Part.Valve, yet the local-name lookup given 'Database.Part'
    ' finds it and reports the XML type 'double' as SwVariantType.Double.
    Assert.Equal(SwVariantType.Double, qlib.GetPropertyByLocalName("Cv", "Database.Part").Type)
    ' By local name only the named classes' own properties count; the base class has no Cv.
    Assert.Null(qlib.GetPropertyByFullName("Database.Part.Cv"))
    ' A bare property name with no class part finds nothing.
    Assert.Null(qlib.GetPropertyByFullName("Cv"))
  End Sub

  <Fact>
  Public Sub RejectsUnknownTypeAndMissingBaseClass()
    Dim strError As String = ""
    ' 'colour' is not an accepted type, so the whole load returns Nothing, and the message names
    ' both the property and the type.
    Assert.Null(LoadLibrary("<class name=""A""><properties><property name=""Tint"" type=""colour"" /></properties></class>", strError))
    Assert.Contains("Invalid type for field 'Tint': colour", strError)
    ' Cleared so the next Contains checks only the second load's message.
    strError = ""
    ' Class B names A as its base, but this file defines no class A.
    Assert.Null(LoadLibrary("<class name=""B"" inherits=""A"" />", strError))
    Assert.Contains("Unable to find base class 'A' for class 'B'", strError)
  End Sub

  <Fact>
  Public Sub ReadsALibraryWithCommentsBetweenItsElements()
    Dim strError As String = ""
    ' Comments sit before the class, between the class and its properties, inside properties and
    ' inside the property; loading must pass over each one.
    Dim qlib As QLibrary = LoadLibrary(
      "<!-- parts --><class name=""Database.Part""><!-- own properties --><properties><!-- text -->" &
      "<property name=""Description"" type=""string"" caption=""Description""><!-- shown in lists --></property></properties></class>", strError)
    Assert.Equal("", strError)
    Assert.Equal("Description", qlib.GetPropertyByFullName("Database.Part.Description").Caption)
  End Sub

  <Fact>
  Public Sub SavingClassesWithNewTablesCreatesTheClassAndPropertyIndexTables()
    Dim strError As String = ""
    Dim qlib As QLibrary = LoadLibrary("<class name=""Database.Part"" />", strError)
    Dim conn As New Aldenor.Data.SwDbConnection(Path.Combine(Path.GetTempPath(), "QLibIndex-" & Guid.NewGuid.ToString("N") & ".mdb"))
    ' An empty string from CreateNew means the new database file was made.
    Assert.Equal("", conn.CreateNew())
    Dim cmd As Aldenor.Data.SwDbCommand = conn.Open(strError)
    ' With the last argument True, both index tables are created here; the single class gets
    ' ClassID 1, and having no properties leaves _PropertyIndex empty.
    Assert.Equal("", qlib.Classes.SaveToDatabase(cmd, "_ClassIndex", "_PropertyIndex", True))
    Assert.Equal(1, cmd.ExecuteScalarInteger("SELECT Max(ClassID) FROM [_ClassIndex]", strError))
    Assert.Equal(0, cmd.ExecuteScalarInteger("SELECT Count(*) FROM [_PropertyIndex]", strError))
    Assert.Equal("", strError)
  End Sub
End Class
