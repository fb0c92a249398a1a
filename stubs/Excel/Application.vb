' Stand-in for Microsoft Excel as the program reaches it through COM automation (late-bound
' "Excel.Application"; stubs/GetObject hands it out). Only the members mduExcel calls exist.
' The workbook is one UTF-8 text file whose path is in the environment variable
' WELROVIK_EXCEL_BOOK. It is read when an Application is made (each GetObject) and written back
' after each change. One entry a line, fields separated by one TAB:
'   saved     2026/12/01 10:00:00   last save time (BuiltinDocumentProperties("Last save time"))
'   window    normal | minimized    read by the user32 stand-in (FindWindow, IsIconic)
'   sheet     Sheet1                the active sheet's name
'   protect   0 | 1                 sheet protection (ProtectContents)
'   active    B5                    the active cell
'   select    B5:C5                 the selection (optional; default the active cell's merge area)
'   merge     B5:C5                 one line per merged area
'   cell      A1  text              as typed: 'text, number, yyyy/mm/dd date, =formula (not calculated)
'   format    A1  NumberFormatLocal (missing: G/標準)
'   unlocked  A1                    cells are locked unless listed
'   shape     name  kind  geometry  weight  rgb  fill  begin-arrowhead  end-arrowhead
'             kind polyline: geometry x,y x,y ...; kind 9 (oval): left,top,width,height
'   macro     Name  text            Run returns the text, {0} in it replaced by the argument
'   ran       Name  argument        appended by Run
' Columns are 48 points wide and rows 18 points high.
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

<ComVisible(True), ProgId("Excel.Application")>
Public Class Application
    Friend ReadOnly Path As String = Environment.GetEnvironmentVariable("WELROVIK_EXCEL_BOOK")
    Friend Saved As String
    Friend Window As String = "normal"
    Friend SheetName As String = "Sheet1"
    Friend Protect As Boolean
    Friend Active As String = "A1"
    Friend Sel As String
    Friend ReadOnly Merges As New List(Of String)
    Friend ReadOnly Ran As New List(Of String)
    Friend ReadOnly Cells As New SortedDictionary(Of Long, String)
    Friend ReadOnly Formats As New SortedDictionary(Of Long, String)
    Friend ReadOnly Unlocked As New SortedSet(Of Long)
    Friend ReadOnly ShapeList As New List(Of Shape)
    Friend ReadOnly Macros As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Friend Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    Public Sub New()
        For Each sLine As String In IO.File.ReadAllLines(Path)
            Dim aryField As String() = sLine.Split(ControlChars.Tab)
            Select Case aryField(0)
                Case "saved"
                    Saved = aryField(1)
                Case "window"
                    Window = aryField(1)
                Case "sheet"
                    SheetName = aryField(1)
                Case "protect"
                    Protect = (aryField(1) = "1")
                Case "active"
                    Active = aryField(1)
                Case "select"
                    Sel = aryField(1)
                Case "merge"
                    Merges.Add(aryField(1))
                Case "cell"
                    Cells(ActiveSheet.Range(aryField(1)).Key) = aryField(2)
                Case "format"
                    Formats(ActiveSheet.Range(aryField(1)).Key) = aryField(2)
                Case "unlocked"
                    Unlocked.Add(ActiveSheet.Range(aryField(1)).Key)
                Case "shape"
                    ShapeList.Add(New Shape(Me, aryField))
                Case "macro"
                    Macros(aryField(1)) = aryField(2)
                Case "ran"
                    Ran.Add(sLine)
            End Select
        Next
    End Sub

    ''' <summary>Writes the workbook back to its file.</summary>
    Friend Sub Save()
        Dim lstOut As New List(Of String)
        If Saved IsNot Nothing Then lstOut.Add("saved" & vbTab & Saved)
        lstOut.Add("window" & vbTab & Window)
        lstOut.Add("sheet" & vbTab & SheetName)
        lstOut.Add("protect" & vbTab & If(Protect, "1", "0"))
        lstOut.Add("active" & vbTab & Active)
        If Sel IsNot Nothing Then lstOut.Add("select" & vbTab & Sel)
        lstOut.AddRange(Merges.Select(Function(sMerge) "merge" & vbTab & sMerge))
        lstOut.AddRange(Cells.Select(Function(kvCell) "cell" & vbTab & Addr(kvCell.Key) & vbTab & kvCell.Value))
        lstOut.AddRange(Formats.Select(Function(kvFormat) "format" & vbTab & Addr(kvFormat.Key) & vbTab & kvFormat.Value))
        lstOut.AddRange(Unlocked.Select(Function(lKey) "unlocked" & vbTab & Addr(lKey)))
        lstOut.AddRange(ShapeList.Select(Function(objShape) "shape" & vbTab & String.Join(vbTab, objShape.Fields)))
        lstOut.AddRange(Macros.Select(Function(kvMacro) "macro" & vbTab & kvMacro.Key & vbTab & kvMacro.Value))
        lstOut.AddRange(Ran)
        IO.File.WriteAllLines(Path, lstOut)
    End Sub

    Friend Shared Function Addr(lKey As Long) As String
        Dim iCol As Integer = CInt(lKey Mod 16384) + 1
        Dim sCol As String = ""
        Do While iCol > 0
            sCol = ChrW(AscW("A"c) + (iCol - 1) Mod 26) & sCol
            iCol = (iCol - 1) \ 26
        Loop
        Return sCol & (lKey \ 16384).ToString()
    End Function

    ''' <summary>Excel's answer to a bad address or a macro the book does not hold.</summary>
    Friend Shared Function Fail(sMsg As String) As COMException
        Return New COMException(sMsg, &H800A03EC)
    End Function

    Public ReadOnly Property ActiveWorkbook As New Workbook(Me)
    Public ReadOnly Property ActiveSheet As New Worksheet(Me)

    Public ReadOnly Property ActiveCell As Range
        Get
            Return ActiveSheet.Range(Active)
        End Get
    End Property

    Public ReadOnly Property Selection As Range
        Get
            Return If(Sel Is Nothing, ActiveCell.MergeArea, ActiveSheet.Range(Sel))
        End Get
    End Property

    ''' <summary>Runs a macro of the book: records a ran line and returns the macro's text.</summary>
    Public Function Run(Macro As String, Optional Arg1 As Object = Nothing) As Object
        If Not Macros.ContainsKey(Macro) Then
            Throw Fail("Cannot run the macro '" & Macro & "'. The macro may not be available in this workbook or all macros may be disabled.")
        End If
        Ran.Add("ran" & vbTab & Macro & vbTab & CStr(Arg1))
        Save()
        Return Macros(Macro).Replace("{0}", CStr(Arg1))
    End Function
End Class

Public Class Workbook
    Private ReadOnly mApp As Application
    Friend Sub New(app As Application)
        mApp = app
    End Sub
    Public ReadOnly Property Name As String
        Get
            Return IO.Path.GetFileName(mApp.Path)
        End Get
    End Property
    Public ReadOnly Property FullName As String
        Get
            Return IO.Path.GetFullPath(mApp.Path)
        End Get
    End Property
    ''' <summary>mduExcel asks only for "Last save time", which a book never saved does not have.</summary>
    Public Function BuiltinDocumentProperties(name As String) As DocumentProperty
        If mApp.Saved Is Nothing Then
            Throw New COMException("Automation error", &H80004005)
        End If
        Return New DocumentProperty With {.Value = Date.ParseExact(mApp.Saved, "yyyy/MM/dd HH:mm:ss", Application.Inv)}
    End Function
End Class

Public Class DocumentProperty
    Public Property Value As Object
End Class

Public Class Worksheet
    Private ReadOnly mApp As Application
    Friend Sub New(app As Application)
        mApp = app
    End Sub
    Public ReadOnly Property Name As String
        Get
            Return mApp.SheetName
        End Get
    End Property
    Public ReadOnly Property ProtectContents As Boolean
        Get
            Return mApp.Protect
        End Get
    End Property
    Public ReadOnly Property Cells(row As Integer, column As Integer) As Range
        Get
            Return New Range(mApp, row, column, row, column)
        End Get
    End Property
    ''' <summary>"B5" or "B5:C6", in capitals.</summary>
    Public ReadOnly Property Range(address As String) As Range
        Get
            Dim objMatch As Match = Regex.Match(address, "^([A-Z]{1,3})([0-9]+)(?::([A-Z]{1,3})([0-9]+))?$")
            If Not objMatch.Success Then Throw Application.Fail("Exception from HRESULT: 0x800A03EC")
            Dim iCol1 As Integer = 0
            Dim iCol2 As Integer = 0
            For Each chLetter As Char In objMatch.Groups(1).Value
                iCol1 = iCol1 * 26 + AscW(chLetter) - 64
            Next
            For Each chLetter As Char In objMatch.Groups(3).Value
                iCol2 = iCol2 * 26 + AscW(chLetter) - 64
            Next
            Dim iRow1 As Integer = CInt(objMatch.Groups(2).Value)
            If iCol2 = 0 Then Return New Range(mApp, iRow1, iCol1, iRow1, iCol1)
            Return New Range(mApp, iRow1, iCol1, CInt(objMatch.Groups(4).Value), iCol2)
        End Get
    End Property
    Public ReadOnly Property Shapes As Shapes
        Get
            Return New Shapes(mApp)
        End Get
    End Property
End Class

''' <summary>A rectangle of cells. Value and the formats work on its top-left cell.</summary>
Public Class Range
    Private ReadOnly mApp As Application
    Friend ReadOnly R1 As Integer
    Friend ReadOnly C1 As Integer
    Friend ReadOnly R2 As Integer
    Friend ReadOnly C2 As Integer
    Friend Sub New(app As Application, iRow1 As Integer, iCol1 As Integer, iRow2 As Integer, iCol2 As Integer)
        If iRow1 < 1 OrElse iCol1 < 1 OrElse iRow2 > 1048576 OrElse iCol2 > 16384 Then Throw Application.Fail("Exception from HRESULT: 0x800A03EC")
        mApp = app
        R1 = iRow1
        C1 = iCol1
        R2 = iRow2
        C2 = iCol2
    End Sub
    Friend ReadOnly Property Key As Long
        Get
            Return R1 * 16384L + C1 - 1
        End Get
    End Property
    Friend ReadOnly Property Address As String
        Get
            Dim sAddr As String = Application.Addr(Key)
            Return If(R1 = R2 AndAlso C1 = C2, sAddr, sAddr & ":" & Application.Addr(R2 * 16384L + C2 - 1))
        End Get
    End Property
    Public ReadOnly Property Row As Integer
        Get
            Return R1
        End Get
    End Property
    Public ReadOnly Property Column As Integer
        Get
            Return C1
        End Get
    End Property
    Public ReadOnly Property Rows As RangeCount
        Get
            Return New RangeCount(R2 - R1 + 1)
        End Get
    End Property
    Public ReadOnly Property Columns As RangeCount
        Get
            Return New RangeCount(C2 - C1 + 1)
        End Get
    End Property
    Public ReadOnly Property Left As Double
        Get
            Return (C1 - 1) * 48.0
        End Get
    End Property
    Public ReadOnly Property Top As Double
        Get
            Return (R1 - 1) * 18.0
        End Get
    End Property
    Public ReadOnly Property Width As Double
        Get
            Return (C2 - C1 + 1) * 48.0
        End Get
    End Property
    Public ReadOnly Property Height As Double
        Get
            Return (R2 - R1 + 1) * 18.0
        End Get
    End Property
    Public ReadOnly Property Locked As Boolean
        Get
            Return Not mApp.Unlocked.Contains(Key)
        End Get
    End Property
    ''' <summary>"" sets General (G/標準).</summary>
    Public Property NumberFormatLocal As String
        Get
            Return If(mApp.Formats.ContainsKey(Key), mApp.Formats(Key), "G/標準")
        End Get
        Set(value As String)
            If value = "" OrElse value = "G/標準" Then mApp.Formats.Remove(Key) Else mApp.Formats(Key) = value
            mApp.Save()
        End Set
    End Property
    ''' <summary>The cell as typed, without a leading '.</summary>
    Public ReadOnly Property Formula As String
        Get
            Dim sText As String = If(mApp.Cells.ContainsKey(Key), mApp.Cells(Key), "")
            Return If(sText.StartsWith("'"), sText.Substring(1), sText)
        End Get
    End Property
    ''' <summary>References are not translated to R1C1.</summary>
    Public ReadOnly Property FormulaR1C1 As String
        Get
            Return Formula
        End Get
    End Property
    ''' <summary>
    ''' Nothing when empty, a String for text (a leading ' or the format @), else a Double or Date
    ''' when the text reads as one. Setting a number or date stores it as Excel would hold it.
    ''' </summary>
    Public Property Value As Object
        Get
            If Not mApp.Cells.ContainsKey(Key) Then Return Nothing
            Dim sText As String = mApp.Cells(Key)
            Dim dValue As Double
            Dim dtValue As Date
            If sText.StartsWith("'") OrElse NumberFormatLocal = "@" Then Return Formula
            If Double.TryParse(sText, NumberStyles.Float, Application.Inv, dValue) Then Return dValue
            If Date.TryParseExact(sText, {"yyyy/M/d", "yyyy/M/d H:mm", "yyyy/M/d H:mm:ss"}, Application.Inv, DateTimeStyles.None, dtValue) Then Return dtValue
            Return sText
        End Get
        Set(value As Object)
            Dim sText As String = If(TypeOf value Is Date, CDate(value).ToString("yyyy/MM/dd HH:mm:ss", Application.Inv), Convert.ToString(value, Application.Inv))
            Dim dValue As Double
            Dim dtValue As Date
            If sText.StartsWith("'") OrElse sText.StartsWith("=") OrElse NumberFormatLocal = "@" Then
            ElseIf Double.TryParse(sText, NumberStyles.Float, Application.Inv, dValue) Then
                sText = dValue.ToString("R", Application.Inv)
            ElseIf Date.TryParseExact(sText, {"yyyy/M/d", "yyyy/M/d H:mm", "yyyy/M/d H:mm:ss"}, Application.Inv, DateTimeStyles.None, dtValue) Then
                sText = dtValue.ToString(If(dtValue.TimeOfDay = TimeSpan.Zero, "yyyy/MM/dd", "yyyy/MM/dd HH:mm:ss"), Application.Inv)
            End If
            If sText = "" Then mApp.Cells.Remove(Key) Else mApp.Cells(Key) = sText
            mApp.Save()
        End Set
    End Property
    ''' <summary>The merged area holding the top-left cell, else this range.</summary>
    Public ReadOnly Property MergeArea As Range
        Get
            For Each sMerge As String In mApp.Merges
                Dim objArea As Range = mApp.ActiveSheet.Range(sMerge)
                If objArea.R1 <= R1 AndAlso R1 <= objArea.R2 AndAlso objArea.C1 <= C1 AndAlso C1 <= objArea.C2 Then Return objArea
            Next
            Return Me
        End Get
    End Property
    ''' <summary>Selects the cell's merge area (mduExcel selects single cells only); its top-left becomes active.</summary>
    Public Sub [Select]()
        Dim objRng As Range = MergeArea
        mApp.Active = Application.Addr(objRng.Key)
        mApp.Sel = objRng.Address
        mApp.Save()
    End Sub
End Class

''' <summary>Range.Rows and Range.Columns; only Count is used.</summary>
Public Class RangeCount
    Public ReadOnly Property Count As Integer
    Friend Sub New(iCount As Integer)
        Count = iCount
    End Sub
End Class

''' <summary>The sheet's shapes. For Each runs over a copy, so a shape may be deleted meanwhile.</summary>
Public Class Shapes
    Implements IEnumerable
    Private ReadOnly mApp As Application
    Friend Sub New(app As Application)
        mApp = app
    End Sub
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mApp.ShapeList.ToArray().GetEnumerator()
    End Function
    Public Function AddPolyline(points As Single(,)) As Shape
        Dim lstPoint As New List(Of String)
        For iPoint As Integer = 0 To points.GetUpperBound(0)
            lstPoint.Add(Shape.Num(points(iPoint, 0)) & "," & Shape.Num(points(iPoint, 1)))
        Next
        Return Add("Freeform", "polyline", String.Join(" ", lstPoint))
    End Function
    ''' <summary>mduExcel adds only ovals (type 9).</summary>
    Public Function AddShape(type As Integer, left As Single, top As Single, width As Single, height As Single) As Shape
        Return Add("Oval", type.ToString(), String.Join(",", {left, top, width, height}.Select(AddressOf Shape.Num)))
    End Function
    Private Function Add(name As String, kind As String, geometry As String) As Shape
        ' Excel's defaults: 0.75 pt line in the theme's blue, filled, no arrowheads.
        Dim objShape As New Shape(mApp, {"shape", name & " " & (mApp.ShapeList.Count + 1), kind, geometry, "0.75", "12874308", "1", "1", "1"})
        mApp.ShapeList.Add(objShape)
        mApp.Save()
        Return objShape
    End Function
End Class

''' <summary>A shape; Fields are its file entry after "shape", and every change is saved.</summary>
Public Class Shape
    Friend ReadOnly App As Application
    Friend ReadOnly Fields As String()
    Friend Sub New(app As Application, aryField As String())
        Me.App = app
        Fields = aryField.Skip(1).ToArray()
    End Sub
    Friend Shared Function Num(sngValue As Single) As String
        Return sngValue.ToString("0.##", Application.Inv)
    End Function
    Friend Sub SetField(iField As Integer, sValue As String)
        Fields(iField) = sValue
        App.Save()
    End Sub
    Public Property Name As String
        Get
            Return Fields(0)
        End Get
        Set(value As String)
            SetField(0, value)
        End Set
    End Property
    Public ReadOnly Property Line As New LineFormat(Me)
    Public ReadOnly Property Fill As New FillFormat(Me)
    Public Sub Delete()
        App.ShapeList.Remove(Me)
        App.Save()
    End Sub
End Class

''' <summary>Shape.Line; mduExcel only sets these, as do the next two classes.</summary>
Public Class LineFormat
    Private ReadOnly mShape As Shape
    Friend Sub New(objShape As Shape)
        mShape = objShape
    End Sub
    Public WriteOnly Property Weight As Single
        Set(value As Single)
            mShape.SetField(3, Shape.Num(value))
        End Set
    End Property
    Public ReadOnly Property ForeColor As ColorFormat
        Get
            Return New ColorFormat(mShape)
        End Get
    End Property
    Public WriteOnly Property BeginArrowheadStyle As Integer
        Set(value As Integer)
            mShape.SetField(6, value.ToString())
        End Set
    End Property
    Public WriteOnly Property EndArrowheadStyle As Integer
        Set(value As Integer)
            mShape.SetField(7, value.ToString())
        End Set
    End Property
End Class

Public Class ColorFormat
    Private ReadOnly mShape As Shape
    Friend Sub New(objShape As Shape)
        mShape = objShape
    End Sub
    Public WriteOnly Property RGB As Integer
        Set(value As Integer)
            mShape.SetField(4, value.ToString())
        End Set
    End Property
End Class

Public Class FillFormat
    Private ReadOnly mShape As Shape
    Friend Sub New(objShape As Shape)
        mShape = objShape
    End Sub
    Public WriteOnly Property Visible As Boolean
        Set(value As Boolean)
            mShape.SetField(5, If(value, "1", "0"))
        End Set
    End Property
End Class
