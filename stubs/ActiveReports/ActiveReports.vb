' Plain stand-in for the report engine (DataDynamics.ActiveReports), its viewer, printer output and
' PDF export. The real engine is not on any registry. This one reads the project's own .rpx layout
' (a plain XML list of sections and controls, in the format defined below), runs the report through
' its events and keeps each page as text; nothing is rendered as pixels. The PDF export hands those
' pages to PDFsharp. Only the members the report and mFrmRptPrint call exist.
'
' Layout: <Report LinesPerPage="n" CharsPerInch="n"> holding <Section Type="PageHeader|GroupHeader|
' Detail|GroupFooter|PageFooter" Name="..." [DataField="..." NewPage="Before"]>, each holding <Label>,
' <TextBox> and <Line> elements with Name, Left, Top, Width (inches), and optional Text, DataField,
' Alignment="Right", Visible="False" and, on a TextBox, Summary="PageNumber|PageCount".
Imports System.Collections.Generic
Imports System.IO
Imports System.Text
Imports System.Xml
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf

Namespace DataDynamics.ActiveReports

    Public Enum SummaryRunning
        None
        Group
        All
    End Enum

    Public MustInherit Class ARControl
        Public Name As String
        Public Left As Single
        Public Top As Single
        Public Width As Single
        Public Visible As Boolean = True
        Public DataField As String = ""
        Public Alignment As String = ""
        Public Overridable Property Text As String = ""
    End Class

    Public Class Label
        Inherits ARControl
    End Class

    Public Class TextBox
        Inherits ARControl
        Public Summary As String = ""
        Public SummaryRunning As SummaryRunning = SummaryRunning.None
    End Class

    Public Class Line
        Inherits ARControl
    End Class

    Public Class Section
        Public Name As String
        Public Controls As New List(Of ARControl)
        ''' <summary>
        ''' This stub keeps the colour but never uses it, so sections print with no background,
        ''' whereas ActiveReports fills a section with its BackColor.
        ''' </summary>
        Public BackColor As Color
        Public Event Format(ByVal sender As Object, ByVal e As EventArgs)

        Friend Sub RaiseFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class PageHeader
        Inherits Section
    End Class

    Public Class GroupHeader
        Inherits Section
        Public DataField As String = ""
        Public NewPage As String = ""
    End Class

    Public Class Detail
        Inherits Section
        Friend Bookmarks As New List(Of String)

        ''' <summary>
        ''' Bookmarks are only collected here and no viewer or export shows them, whereas
        ''' ActiveReports lists them as the document's table of contents.
        ''' </summary>
        Public Sub AddBookmark(ByVal text As String)
            Bookmarks.Add(text)
        End Sub
    End Class

    Public Class GroupFooter
        Inherits Section
    End Class

    Public Class PageFooter
        Inherits Section
    End Class

    Public Class Field
        Public Value As Object
    End Class

    Public Class FieldCollection
        Private ReadOnly mFields As New Dictionary(Of String, Field)(StringComparer.OrdinalIgnoreCase)

        Public Sub Add(ByVal name As String)
            mFields(name) = New Field
        End Sub

        Default Public ReadOnly Property Item(ByVal name As String) As Field
            Get
                Return mFields(name)
            End Get
        End Property

        Friend Function Contains(ByVal name As String) As Boolean
            Return mFields.ContainsKey(name)
        End Function
    End Class

    ''' <summary>The printer the document goes to: it writes the pages to PRINTER\ beside the program.</summary>
    Public Class Printer
        Public PrinterName As String = ""
    End Class

    ''' <summary>The pages of a run report, as text.</summary>
    Public Class Document
        Public ReadOnly Pages As New List(Of String)
        Public ReadOnly Printer As New Printer

        ''' <summary>
        ''' Unlike ActiveReports, this sends nothing to a printer. It writes the pages, split by
        ''' form feeds, to a UTF-8 text file named after PrinterName (or 既定のプリンター when that is
        ''' empty), with characters invalid in file names replaced by underscores.
        ''' </summary>
        Public Sub Print()
            Dim strDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PRINTER")
            Directory.CreateDirectory(strDir)
            Dim strName As String = If(Printer.PrinterName = "", "既定のプリンター", Printer.PrinterName)
            For Each c As Char In Path.GetInvalidFileNameChars()
                strName = strName.Replace(c, "_"c)
            Next
            File.WriteAllText(Path.Combine(strDir, strName & "_" & Format(Now, "yyyyMMddHHmmssfff") & ".txt"), Text, Encoding.UTF8)
        End Sub

        Friend ReadOnly Property Text As String
            Get
                Return String.Join(vbFormFeed, Pages)
            End Get
        End Property
    End Class

    Public Class ActiveReport

        Public Class FetchEventArgs
            Inherits EventArgs
            Public EOF As Boolean
        End Class

        Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

        Public ReadOnly Fields As New FieldCollection
        Public ReadOnly Sections As New Dictionary(Of String, Section)
        Public ReadOnly Document As New Document
        Private mintLinesPerPage As Integer = 60
        Private mintCharsPerInch As Integer = 12
        Private Shared ReadOnly Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")

        ''' <summary>Reads the layout from the embedded resource of the report's assembly.</summary>
        Public Sub LoadLayout(ByVal type As Type, ByVal resourceName As String)
            Dim xml As New XmlDocument
            Using st As Stream = type.Assembly.GetManifestResourceStream(resourceName)
                xml.Load(st)
            End Using
            Dim root As XmlElement = xml.DocumentElement
            If root.HasAttribute("LinesPerPage") Then mintLinesPerPage = CInt(root.GetAttribute("LinesPerPage"))
            If root.HasAttribute("CharsPerInch") Then mintCharsPerInch = CInt(root.GetAttribute("CharsPerInch"))
            For Each xs As XmlElement In root.SelectNodes("Section")
                Dim sec As Section
                Select Case xs.GetAttribute("Type")
                    Case "PageHeader" : sec = New PageHeader
                    Case "GroupHeader" : sec = New GroupHeader With {.DataField = xs.GetAttribute("DataField"), .NewPage = xs.GetAttribute("NewPage")}
                    Case "Detail" : sec = New Detail
                    Case "GroupFooter" : sec = New GroupFooter
                    Case Else : sec = New PageFooter
                End Select
                sec.Name = xs.GetAttribute("Name")
                For Each xc As XmlElement In xs.ChildNodes.OfType(Of XmlElement)()
                    Dim ctl As ARControl
                    Select Case xc.Name
                        Case "Label" : ctl = New Label
                        Case "TextBox" : ctl = New TextBox With {.Summary = xc.GetAttribute("Summary")}
                        Case Else : ctl = New Line
                    End Select
                    ctl.Name = xc.GetAttribute("Name")
                    ctl.Left = Val(xc.GetAttribute("Left"))
                    ctl.Top = Val(xc.GetAttribute("Top"))
                    ctl.Width = Val(xc.GetAttribute("Width"))
                    ctl.Text = xc.GetAttribute("Text")
                    ctl.DataField = xc.GetAttribute("DataField")
                    ctl.Alignment = xc.GetAttribute("Alignment")
                    ctl.Visible = xc.GetAttribute("Visible") <> "False"
                    sec.Controls.Add(ctl)
                Next
                Sections(sec.Name) = sec
            Next
        End Sub

        Private Function FindSection(Of T As Section)() As T
            Return Sections.Values.OfType(Of T)().FirstOrDefault()
        End Function

        ''' <summary>
        ''' Raises DataInitialize, then FetchData until EOF; binds the fields to the controls, starts a
        ''' group where the group header's field changes, formats each section and keeps the pages.
        ''' </summary>
        Public Sub Run()
            ' Only the first section of each kind takes part, so at most one group level runs.
            ' ActiveReports runs every group header and footer in the layout.
            Dim pageHeader As PageHeader = FindSection(Of PageHeader)()
            Dim groupHeader As GroupHeader = FindSection(Of GroupHeader)()
            Dim detail As Detail = FindSection(Of Detail)()
            Dim groupFooter As GroupFooter = FindSection(Of GroupFooter)()
            Dim pageFooter As PageFooter = FindSection(Of PageFooter)()
            Dim bodies As New List(Of List(Of String)) From {New List(Of String)}
            Dim blnFirst As Boolean = True
            Dim objKey As Object = Nothing

            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            Do
                Dim args As New FetchEventArgs With {.EOF = True}
                RaiseEvent FetchData(Me, args)
                If args.EOF Then Exit Do
                Bind()
                If groupHeader IsNot Nothing Then
                    Dim objNew As Object = If(Fields.Contains(groupHeader.DataField), Fields(groupHeader.DataField).Value, Nothing)
                    If blnFirst OrElse Not Equals(objNew, objKey) Then
                        If Not blnFirst Then AddLines(bodies, Render(groupFooter))
                        If groupHeader.NewPage = "Before" AndAlso bodies(bodies.Count - 1).Count > 0 Then bodies.Add(New List(Of String))
                        AddLines(bodies, Render(groupHeader))
                        objKey = objNew
                    End If
                End If
                blnFirst = False
                AddLines(bodies, Render(detail))
            Loop
            If Not blnFirst Then AddLines(bodies, Render(groupFooter))

            Document.Pages.Clear()
            For intPage As Integer = 1 To bodies.Count
                If pageHeader IsNot Nothing Then
                    For Each ctl In pageHeader.Controls.OfType(Of TextBox)()
                        If ctl.Summary = "PageNumber" OrElse (ctl.Summary = "PageCount" AndAlso ctl.SummaryRunning <> SummaryRunning.None) Then ctl.Text = CStr(intPage)
                        If ctl.Summary = "PageCount" AndAlso ctl.SummaryRunning = SummaryRunning.None Then ctl.Text = CStr(bodies.Count)
                    Next
                End If
                Dim page As New List(Of String)(Render(pageHeader))
                page.AddRange(bodies(intPage - 1))
                page.AddRange(Render(pageFooter))
                Document.Pages.Add(String.Join(vbCrLf, page))
            Next
        End Sub

        Private Sub AddLines(ByVal bodies As List(Of List(Of String)), ByVal lines As List(Of String))
            ' Pages break by counting text lines against LinesPerPage, not by section heights as
            ' in ActiveReports. A section moves whole to a new page unless the current page is
            ' still empty.
            If bodies(bodies.Count - 1).Count > 0 AndAlso bodies(bodies.Count - 1).Count + lines.Count > mintLinesPerPage Then bodies.Add(New List(Of String))
            bodies(bodies.Count - 1).AddRange(lines)
        End Sub

        Private Sub Bind()
            For Each sec In Sections.Values
                For Each ctl In sec.Controls
                    ' Field values reach the controls as plain ToString text with no output
                    ' formatting, and Nothing becomes an empty string.
                    If ctl.DataField <> "" AndAlso Fields.Contains(ctl.DataField) Then ctl.Text = If(Fields(ctl.DataField).Value, "").ToString
                Next
            Next
        End Sub

        ''' <summary>One text line per distinct Top of the visible controls, each placed at its Left.</summary>
        Private Function Render(ByVal sec As Section) As List(Of String)
            Dim lines As New List(Of String)
            If sec Is Nothing Then Return lines
            sec.RaiseFormat()
            For Each grp In sec.Controls.Where(Function(c) c.Visible).GroupBy(Function(c) c.Top).OrderBy(Function(g) g.Key)
                Dim sb As New StringBuilder
                Dim intCol As Integer = 0
                For Each ctl In grp.OrderBy(Function(c) c.Left)
                    Dim strText As String = If(TypeOf ctl Is Line, New String("-"c, CInt(ctl.Width * mintCharsPerInch)), ctl.Text)
                    Dim intLeft As Integer = CInt(ctl.Left * mintCharsPerInch)
                    If ctl.Alignment = "Right" Then intLeft = Math.Max(intLeft, intLeft + CInt(ctl.Width * mintCharsPerInch) - Shift_JIS.GetByteCount(strText))
                    If intCol > 0 AndAlso intLeft <= intCol Then intLeft = intCol + 1
                    sb.Append(" "c, intLeft - intCol).Append(strText)
                    intCol = intLeft + Shift_JIS.GetByteCount(strText)
                Next
                lines.Add(sb.ToString.TrimEnd)
            Next
            Return lines
        End Function

    End Class

    Namespace Viewer
        ''' <summary>Shows the pages of a document as text.</summary>
        Public Class Viewer
            Inherits System.Windows.Forms.UserControl

            Private ReadOnly txtPages As New System.Windows.Forms.TextBox With {
                .Multiline = True, .ReadOnly = True, .ScrollBars = System.Windows.Forms.ScrollBars.Both,
                .WordWrap = False, .Dock = System.Windows.Forms.DockStyle.Fill, .Font = New Font("IPAGothic", 9)}
            Private mDocument As Document

            Public Sub New()
                Controls.Add(txtPages)
            End Sub

            Public Property Document As Document
                Get
                    Return mDocument
                End Get
                Set(ByVal value As Document)
                    mDocument = value
                    txtPages.Text = String.Join(vbCrLf & New String("="c, 60) & vbCrLf, value.Pages)
                    txtPages.Select(0, 0)
                End Set
            End Property
        End Class
    End Namespace

    Namespace Export.Pdf
        ''' <summary>
        ''' Writes the document to the chosen file as a PDF (PDFsharp): one landscape A4 page per report
        ''' page, holding that page's lines in IPAGothic, a fixed-width font, so the columns stay aligned.
        ''' </summary>
        Public Class PdfExport
            Public Sub Export(ByVal document As Document, ByVal filePath As String)
                If GlobalFontSettings.FontResolver Is Nothing Then GlobalFontSettings.FontResolver = New IPAGothicResolver
                Using pdf As New PdfDocument
                    Dim font As New XFont(IPAGothicResolver.Family, 9)
                    For Each strPage In document.Pages
                        Dim page As PdfPage = pdf.AddPage()
                        page.Size = PageSize.A4
                        page.Orientation = PageOrientation.Landscape
                        Using gfx As XGraphics = XGraphics.FromPdfPage(page)
                            Dim y As Double = 36
                            For Each strLine In strPage.Split({vbCrLf}, StringSplitOptions.None)
                                gfx.DrawString(strLine, font, XBrushes.Black, 36, y)
                                y += 12
                            Next
                        End Using
                    Next
                    pdf.Save(filePath)
                End Using
            End Sub
        End Class

        ''' <summary>Serves IPAGothic from Debian's fonts-ipafont-gothic for every face PDFsharp asks for.</summary>
        Friend Class IPAGothicResolver
            Implements IFontResolver
            Public Const Family As String = "IPAGothic"

            Public Function ResolveTypeface(ByVal familyName As String, ByVal bold As Boolean, ByVal italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
                Return New FontResolverInfo(Family)
            End Function

            Public Function GetFont(ByVal faceName As String) As Byte() Implements IFontResolver.GetFont
                Return File.ReadAllBytes("/usr/share/fonts/opentype/ipafont-gothic/ipag.ttf")
            End Function
        End Class
    End Namespace

End Namespace
