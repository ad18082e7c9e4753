' Stand-in for Excels objektmodel (Microsoft.Office.Interop.Excel): kun de medlemmer, som DravoVo
' kalder, med cellerne i hukommelsen. Intet registry har Excel eller dens interop-assembly.

Public Enum XlMousePointer
    xlDefault = -4143
    xlWait = 2
End Enum

Public Enum XlCalculation
    xlCalculationAutomatic = -4105
    xlCalculationManual = -4135
End Enum

Public Class Application
    Public Property Cursor As XlMousePointer = XlMousePointer.xlDefault
    Public Property ScreenUpdating As Boolean = True
    ''' <summary>
    ''' Starts as an empty string, while Excel returns False as long as it controls the status bar.
    ''' </summary>
    Public Property StatusBar As Object = ""
    Public Property Interactive As Boolean = True
    Public Property EnableEvents As Boolean = True
    Public Property DisplayAlerts As Boolean = True
    Public Property Calculation As XlCalculation = XlCalculation.xlCalculationAutomatic
    Public ReadOnly Property ErrorCheckingOptions As New ErrorCheckingOptions
    Public ReadOnly Property Worksheets As Sheets
    Public Property ActiveSheet As Worksheet

    ' En projektmappe starter med ét ark
    Public Sub New()
        Worksheets = New Sheets(Me)
        Worksheets.Add()
    End Sub

    ' Cellen i det aktive ark
    Public ReadOnly Property Cells(ByVal row As Integer, ByVal column As Integer) As Range
        Get
            Return New Range(ActiveSheet, row, column, row, column)
        End Get
    End Property
End Class

Public Class ErrorCheckingOptions
    Public Property NumberAsText As Boolean = True
End Class

Public Class Sheets
    Inherits List(Of Worksheet)
    Private ReadOnly app As Application

    Friend Sub New(ByVal InApplication As Application)
        app = InApplication
    End Sub

    ' Det nye ark bliver det aktive
    Public Overloads Function Add() As Worksheet
        ' Appends the sheet at the end, unlike Excel, which without Before or After inserts the
        ' new sheet before the active one.
        Dim ark As New Worksheet With {.Name = "Ark" & (Count + 1)}
        MyBase.Add(ark)
        app.ActiveSheet = ark
        Return ark
    End Function
End Class

' En celles indhold og udseende
Public Class Celle
    Public Value As Object
    Public NumberFormat As Object
    Public Color As Object
    Public Note As String
End Class

Public Class Worksheet
    Public Property Name As String
    ' Cellerne række for række, nøglet på (række, kolonne)
    Public ReadOnly Celler As New SortedDictionary(Of (Integer, Integer), Celle)

    Public ReadOnly Property Cells As Range
        Get
            Return New Range(Me, 1, 1, Integer.MaxValue, Integer.MaxValue)
        End Get
    End Property

    ' Adresse som "B2" eller "B2:C3"
    Public Function Range(ByVal Cell1 As String) As Range
        Dim dele() As String = Cell1.Replace("$", "").Split(":"c)
        Dim fra = Celleadresse(dele(0))
        Dim til = Celleadresse(dele(dele.Length - 1))
        Return New Range(Me, fra.Item1, fra.Item2, til.Item1, til.Item2)
    End Function

    Private Shared Function Celleadresse(ByVal adresse As String) As (Integer, Integer)
        Dim kolonne As Integer = 0
        Dim i As Integer = 0
        Do While Char.IsLetter(adresse(i))
            kolonne = kolonne * 26 + Asc(Char.ToUpper(adresse(i))) - Asc("A") + 1
            i += 1
        Loop
        Return (CInt(adresse.Substring(i)), kolonne)
    End Function
End Class

Public Class Range
    Private ReadOnly ark As Worksheet
    Private ReadOnly r1, k1, r2, k2 As Integer

    Friend Sub New(ByVal InArk As Worksheet, ByVal InR1 As Integer, ByVal InK1 As Integer, ByVal InR2 As Integer, ByVal InK2 As Integer)
        ark = InArk : r1 = InR1 : k1 = InK1 : r2 = InR2 : k2 = InK2
    End Sub

    ' Kolonnebogstaver: 1 = A, 26 = Z, 27 = AA
    Public Shared Function Kolonnebogstaver(ByVal kolonne As Integer) As String
        Dim bogstaver As String = ""
        Do While kolonne > 0
            bogstaver = Chr(Asc("A") + (kolonne - 1) Mod 26) & bogstaver
            kolonne = (kolonne - 1) \ 26
        Loop
        Return bogstaver
    End Function

    Public ReadOnly Property Address As String
        Get
            ' Gives only the top-left cell even for a larger range, unlike Excel, which returns
            ' both corners, such as $A$1:$B$2.
            Return "$" & Kolonnebogstaver(k1) & "$" & r1
        End Get
    End Property

    Private Function Celle(ByVal r As Integer, ByVal k As Integer) As Celle
        If Not ark.Celler.ContainsKey((r, k)) Then ark.Celler((r, k)) = New Celle
        Return ark.Celler((r, k))
    End Function

    Private Sub ForHverCelle(ByVal handling As Action(Of Celle))
        For r As Integer = r1 To r2
            For k As Integer = k1 To k2
                handling(Celle(r, k))
            Next
        Next
    End Sub

    ' Et 2-dimensionelt array fylder cellerne fra øverste venstre hjørne, inden for området
    Public Property Value As Object
        Get
            ' Returns only the top-left cell, unlike Excel, where a multi-cell range gives a 2-D
            ' array.
            Return Celle(r1, k1).Value
        End Get
        Set(ByVal vaerdi As Object)
            ' Takes only a 2-D array and leaves cells beyond a smaller array unchanged, while
            ' Excel also takes a single value for every cell and puts #N/A beyond a smaller array.
            Dim arr As Array = vaerdi
            For r As Integer = 0 To Math.Min(r2 - r1, arr.GetLength(0) - 1)
                For k As Integer = 0 To Math.Min(k2 - k1, arr.GetLength(1) - 1)
                    Celle(r1 + r, k1 + k).Value = arr.GetValue(arr.GetLowerBound(0) + r, arr.GetLowerBound(1) + k)
                Next
            Next
        End Set
    End Property

    Public WriteOnly Property NumberFormat As Object
        Set(ByVal format As Object)
            ForHverCelle(Sub(c) c.NumberFormat = format)
        End Set
    End Property

    Public ReadOnly Property Interior As Interior
        Get
            Return New Interior(AddressOf ForHverCelle)
        End Get
    End Property

    Public Function NoteText(Optional ByVal Text As String = Nothing) As String
        If Not IsNothing(Text) Then Celle(r1, k1).Note = Text
        Return Celle(r1, k1).Note
    End Function

    Public ReadOnly Property EntireColumn As Range
        Get
            Return New Range(ark, 1, k1, Integer.MaxValue, k2)
        End Get
    End Property

    ' Visningen i stand-in-værten tilpasser selv kolonnerne
    Public Sub AutoFit()
    End Sub

    Public Sub Clear()
        For Each noegle In ark.Celler.Keys.ToList()
            If noegle.Item1 >= r1 And noegle.Item1 <= r2 And noegle.Item2 >= k1 And noegle.Item2 <= k2 Then ark.Celler.Remove(noegle)
        Next
    End Sub
End Class

Public Class Interior
    Private ReadOnly forHverCelle As Action(Of Action(Of Celle))

    Friend Sub New(ByVal InForHverCelle As Action(Of Action(Of Celle)))
        forHverCelle = InForHverCelle
    End Sub

    Public WriteOnly Property Color As Object
        Set(ByVal farve As Object)
            forHverCelle(Sub(c) c.Color = farve)
        End Set
    End Property
End Class
