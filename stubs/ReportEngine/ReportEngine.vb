' Stand-in for the commercial report engine, a renderer that no registry here serves. A report lays its
' fields out as text pages from the rows of its DataSource; the viewer shows a document's pages.
' There is no printer: Printer only keeps its settings.
Public Class Field
    Public ReadOnly strCaption As String
    Public ReadOnly strColumn As String
    Public ReadOnly intWidth As Integer

    Public Sub New(ByVal strCaption As String, ByVal strColumn As String, ByVal intWidth As Integer)
        Me.strCaption = strCaption
        Me.strColumn = strColumn
        Me.intWidth = intWidth
    End Sub
End Class

Public Class Printer
    Public Property Landscape As Boolean
End Class

Public Class Document
    Public ReadOnly Property Printer As New Printer
    Public ReadOnly Property Pages As New List(Of String)
    Public Event PageAdded As EventHandler

    Friend Sub AddPage(ByVal strPage As String)
        Pages.Add(strPage)
        RaiseEvent PageAdded(Me, EventArgs.Empty)
    End Sub
End Class

''' <summary>
''' The report's definition fills the sections: a new page begins whenever a GroupFields value
''' changes; Header and Footer print caption and value, Detail one line a row under its captions.
''' </summary>
Public Class Report
    Public Property DataSource As Object
    Public ReadOnly Property Document As New Document
    Public ReadOnly Property GroupFields As New List(Of String)
    Public ReadOnly Property Header As New List(Of Field)
    Public ReadOnly Property Detail As New List(Of Field)
    Public ReadOnly Property Footer As New List(Of Field)

    Public Sub Run()
        Dim strKey As String = Nothing
        Dim sbPage As Text.StringBuilder = Nothing
        Dim drLast As DataRow = Nothing
        For Each dr As DataRow In CType(DataSource, DataTable).Rows
            Dim strRowKey As String = String.Join(vbTab, GroupFields.Select(Function(f) dr(f).ToString()))
            If sbPage Is Nothing OrElse strRowKey <> strKey Then
                If sbPage IsNot Nothing Then subEndPage(sbPage, drLast)
                sbPage = New Text.StringBuilder
                strKey = strRowKey
                sbPage.AppendLine(String.Join("  ", Header.Select(Function(f) f.strCaption & ":" & dr(f.strColumn).ToString())))
                sbPage.AppendLine(String.Concat(Detail.Select(Function(f) f.strCaption.PadRight(f.intWidth))))
            End If
            sbPage.AppendLine(String.Concat(Detail.Select(Function(f) dr(f.strColumn).ToString().PadRight(f.intWidth))))
            drLast = dr
        Next
        If sbPage IsNot Nothing Then subEndPage(sbPage, drLast)
    End Sub

    Private Sub subEndPage(ByVal sbPage As Text.StringBuilder, ByVal dr As DataRow)
        sbPage.AppendLine(String.Join("  ", Footer.Select(Function(f) f.strCaption & ":" & dr(f.strColumn).ToString())))
        Document.AddPage(sbPage.ToString())
    End Sub
End Class

''' <summary>Shows every page of its Document, also those added after it was handed over.</summary>
Public Class Viewer
    Inherits TextBox
    Private mdoc As Document

    Public Sub New()
        Multiline = True
        Me.ReadOnly = True
        ScrollBars = ScrollBars.Both
        WordWrap = False
        TabStop = False
        Font = New Drawing.Font(Drawing.FontFamily.GenericMonospace, 10)
    End Sub

    Public Property Document As Document
        Get
            Return mdoc
        End Get
        Set(ByVal value As Document)
            If mdoc IsNot Nothing Then RemoveHandler mdoc.PageAdded, AddressOf subShow
            mdoc = value
            AddHandler mdoc.PageAdded, AddressOf subShow
            subShow(Nothing, EventArgs.Empty)
        End Set
    End Property

    Private Sub subShow(ByVal sender As Object, ByVal e As EventArgs)
        Text = String.Join(vbCrLf, mdoc.Pages.Select(
            Function(p, i) "---- " & (i + 1).ToString() & " / " & mdoc.Pages.Count.ToString() & " ----" & vbCrLf & p))
    End Sub
End Class
