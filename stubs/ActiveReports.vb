' Stand-in for DataDynamics.ActiveReports (a third-party report engine): loads a plain XML
' layout, raises DataInitialize and FetchData, lays each record out onto page images, and
' shows, prints (System.Drawing.Printing) or exports them to PDF (PDFsharp; bars by ZXing.Net).
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Globalization
Imports System.Xml.Linq
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Namespace DataDynamics.ActiveReports

    Public Enum BarCodeStyle
        None
        EAN_13
        UPC_A
    End Enum

    Public Enum SummaryType
        None
        PageCount
    End Enum

    ''' <summary>For a PageCount box: None the report's page total, Group the page within the group, All the page number.</summary>
    Public Enum SummaryRunning
        None
        Group
        All
    End Enum

    Public MustInherit Class ARControl
        Public Property Name As String
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single
        Public Property Visible As Boolean = True
        Public Property DataField As String
        Public Property Text As String
        Public Property FontSize As Single = 10
        Public Property Bold As Boolean
        Public Property Alignment As StringAlignment

        Friend Function Clone() As ARControl
            Return CType(MemberwiseClone(), ARControl)
        End Function
    End Class

    Public Class Label
        Inherits ARControl
    End Class

    Public Class TextBox
        Inherits ARControl
        Public Property OutputFormat As String
        Public Property SummaryType As SummaryType
        Public Property SummaryRunning As SummaryRunning
    End Class

    Public Class Barcode
        Inherits ARControl
        Public Property Style As BarCodeStyle
    End Class

    Public Class Line
        Inherits ARControl
    End Class

    Public Class Section
        Public Property Name As String
        Public Property Height As Single
        Public Property Visible As Boolean = True
        Public ReadOnly Property Controls As New List(Of ARControl)
    End Class

    Public Class PageHeader
        Inherits Section
    End Class

    Public Class GroupHeader
        Inherits Section
        ''' <summary>The field whose change starts a new group.</summary>
        Public Property DataField As String
        ''' <summary>
        ''' The stub uses a Boolean here, and True starts a fresh page before each group after the
        ''' first. In ActiveReports, NewPage is an enumeration that chooses a page break before a
        ''' section, after it, or both.
        ''' </summary>
        Public Property NewPage As Boolean
    End Class

    Public Class Detail
        Inherits Section
    End Class

    Public Class GroupFooter
        Inherits Section
    End Class

    Public Class PageFooter
        Inherits Section
    End Class

    Public Class SectionCollection
        Inherits List(Of Section)

        Default Public Overloads ReadOnly Property Item(ByVal strName As String) As Section
            Get
                Return Find(Function(sec) sec.Name = strName)
            End Get
        End Property
    End Class

    Public Class Field
        Public Property Value As Object
    End Class

    Public Class FieldCollection
        Private mdic As New Dictionary(Of String, Field)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>Adds a field; a name already there is kept as it is.</summary>
        Public Sub Add(ByVal strName As String)
            If Not mdic.ContainsKey(strName) Then mdic.Add(strName, New Field)
        End Sub

        Default Public ReadOnly Property Item(ByVal strName As String) As Field
            Get
                Return mdic(strName)
            End Get
        End Property
    End Class

    Public Class ActiveReport
        Public Const C_Dpi As Single = 150

        Public ReadOnly Property Sections As New SectionCollection
        Public ReadOnly Property Fields As New FieldCollection
        Public ReadOnly Property Document As New Document
        ''' <summary>
        ''' The stub sets paper size and a single margin on the report, in inches. ActiveReports
        ''' keeps them under PageSettings, with a separate margin for each side.
        ''' </summary>
        Public Property PageWidth As Single = 8.27F
        Public Property PageHeight As Single = 11.69F
        Public Property Margin As Single = 0.4F
        Public Property FontName As String = "IPAGothic"

        Public Class FetchEventArgs
            Inherits EventArgs
            Public Property EOF As Boolean = True
        End Class

        Public Delegate Sub FetchEventHandler(ByVal sender As Object, ByVal eArgs As FetchEventArgs)
        Public Event DataInitialize As EventHandler
        Public Event FetchData As FetchEventHandler

        Private mPages As List(Of List(Of ARControl))
        Private mGroupPage As List(Of Integer)
        Private msngY As Single

        ''' <summary>Reads the layout (XML: report, Section and Control elements whose attributes are properties) from an embedded resource.</summary>
        Public Sub LoadLayout(ByVal objType As Type, ByVal strName As String)
            Dim xdoc As XDocument
            Using st As Stream = objType.Assembly.GetManifestResourceStream(strName)
                xdoc = XDocument.Load(st)
            End Using
            subSetProps(Me, xdoc.Root)
            For Each xs As XElement In xdoc.Root.Elements("Section")
                Dim sec As Section = CType(fncNew(xs), Section)
                For Each xc As XElement In xs.Elements("Control")
                    sec.Controls.Add(CType(fncNew(xc), ARControl))
                Next
                Sections.Add(sec)
            Next
        End Sub

        Private Shared Function fncNew(ByVal xe As XElement) As Object
            Dim obj As Object = Activator.CreateInstance(GetType(ActiveReport).Assembly.GetType("DataDynamics.ActiveReports." & xe.Attribute("Type").Value, True))
            subSetProps(obj, xe)
            Return obj
        End Function

        Private Shared Sub subSetProps(ByVal obj As Object, ByVal xe As XElement)
            For Each xa As XAttribute In xe.Attributes
                If xa.Name.LocalName = "Type" Then Continue For
                Dim pi As Reflection.PropertyInfo = obj.GetType.GetProperty(xa.Name.LocalName)
                pi.SetValue(obj, If(pi.PropertyType.IsEnum, [Enum].Parse(pi.PropertyType, xa.Value), Convert.ChangeType(xa.Value, pi.PropertyType, CultureInfo.InvariantCulture)))
            Next
        End Sub

        ''' <summary>Raises the events and lays the records out onto Document.Pages.</summary>
        Public Sub Run()
            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            mPages = New List(Of List(Of ARControl))
            mGroupPage = New List(Of Integer)
            Dim grh As GroupHeader = Sections.OfType(Of GroupHeader).FirstOrDefault
            Dim objGroup As Object = Nothing
            Do
                Dim e As New FetchEventArgs
                RaiseEvent FetchData(Me, e)
                If e.EOF Then Exit Do
                Dim objKey As Object = If(grh Is Nothing, Nothing, Fields(grh.DataField).Value)
                If mPages.Count = 0 OrElse Not Equals(objKey, objGroup) Then
                    If mPages.Count > 0 Then subPlace(Sections.OfType(Of GroupFooter).FirstOrDefault)
                    If mPages.Count = 0 OrElse (grh IsNot Nothing AndAlso grh.NewPage) Then subNewPage(1)
                    subPlace(grh)
                    objGroup = objKey
                End If
                subPlace(Sections.OfType(Of Detail).FirstOrDefault)
            Loop
            If mPages.Count > 0 Then subPlace(Sections.OfType(Of GroupFooter).FirstOrDefault)
            Document.Pages.Clear()
            For intI As Integer = 0 To mPages.Count - 1
                Document.Pages.Add(fncRender(intI))
            Next
        End Sub

        Private Function fncFooterHeight() As Single
            Dim pgf As Section = Sections.OfType(Of PageFooter).FirstOrDefault
            Return If(pgf Is Nothing OrElse Not pgf.Visible, 0, pgf.Height)
        End Function

        Private Sub subNewPage(ByVal intGroupPage As Integer)
            If mPages.Count > 0 Then
                msngY = PageHeight - Margin - fncFooterHeight()
                subPlace(Sections.OfType(Of PageFooter).FirstOrDefault)
            End If
            mPages.Add(New List(Of ARControl))
            mGroupPage.Add(intGroupPage)
            msngY = Margin
            subPlace(Sections.OfType(Of PageHeader).FirstOrDefault)
        End Sub

        ''' <summary>Places a copy of the section's visible controls, with their values now, at the current position.</summary>
        Private Sub subPlace(ByVal sec As Section)
            If sec Is Nothing OrElse Not sec.Visible Then Return
            If TypeOf sec IsNot PageHeader AndAlso TypeOf sec IsNot PageFooter AndAlso msngY + sec.Height > PageHeight - Margin - fncFooterHeight() Then
                subNewPage(mGroupPage(mGroupPage.Count - 1) + 1)
            End If
            For Each ctl As ARControl In sec.Controls
                If Not ctl.Visible Then Continue For
                Dim ctlPage As ARControl = ctl.Clone()
                ctlPage.Top += msngY
                If Not String.IsNullOrEmpty(ctl.DataField) Then
                    Dim objValue As Object = Fields(ctl.DataField).Value
                    Dim strFormat As String = If(TypeOf ctl Is TextBox, CType(ctl, TextBox).OutputFormat, Nothing)
                    ctlPage.Text = If(String.IsNullOrEmpty(strFormat) OrElse TypeOf objValue IsNot IFormattable, Convert.ToString(objValue), String.Format("{0:" & strFormat & "}", objValue))
                End If
                mPages(mPages.Count - 1).Add(ctlPage)
            Next
            msngY += sec.Height
        End Sub

        Private Function fncRender(ByVal intPage As Integer) As Bitmap
            Dim bmp As New Bitmap(CInt(PageWidth * C_Dpi), CInt(PageHeight * C_Dpi))
            bmp.SetResolution(C_Dpi, C_Dpi)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                For Each ctl As ARControl In mPages(intPage)
                    Dim rect As New RectangleF(ctl.Left * C_Dpi, ctl.Top * C_Dpi, ctl.Width * C_Dpi, ctl.Height * C_Dpi)
                    Dim strText As String = ctl.Text
                    If TypeOf ctl Is TextBox AndAlso CType(ctl, TextBox).SummaryType = SummaryType.PageCount Then
                        Select Case CType(ctl, TextBox).SummaryRunning
                            Case SummaryRunning.None : strText = CStr(mPages.Count)
                            Case SummaryRunning.Group : strText = CStr(mGroupPage(intPage))
                            Case Else : strText = CStr(intPage + 1)
                        End Select
                    End If
                    Using fnt As New Font(FontName, ctl.FontSize, If(ctl.Bold, FontStyle.Bold, FontStyle.Regular))
                        If TypeOf ctl Is Line Then
                            g.DrawLine(Pens.Black, rect.Left, rect.Top, rect.Right, rect.Bottom)
                        ElseIf TypeOf ctl Is Barcode Then
                            subDrawBarcode(g, CType(ctl, Barcode).Style, strText, fnt, rect)
                        Else
                            Using sf As New StringFormat With {.Alignment = ctl.Alignment, .LineAlignment = StringAlignment.Center}
                                g.DrawString(strText, fnt, Brushes.Black, rect, sf)
                            End Using
                        End If
                    End Using
                Next
            End Using
            Return bmp
        End Function

        ''' <summary>Draws the bars of the style; a value the style can't encode is drawn as digits; style None draws nothing.</summary>
        Private Shared Sub subDrawBarcode(ByVal g As Graphics, ByVal style As BarCodeStyle, ByVal strValue As String, ByVal fnt As Font, ByVal rect As RectangleF)
            If style = BarCodeStyle.None OrElse String.IsNullOrEmpty(strValue) Then Return
            Try
                Dim bw As New ZXing.BarcodeWriter With {
                    .Format = If(style = BarCodeStyle.EAN_13, ZXing.BarcodeFormat.EAN_13, ZXing.BarcodeFormat.UPC_A),
                    .Options = New ZXing.Common.EncodingOptions With {.Width = CInt(rect.Width), .Height = CInt(rect.Height), .Margin = 0, .PureBarcode = True}}
                Using bmp As Bitmap = bw.Write(strValue)
                    g.DrawImage(bmp, rect)
                End Using
            Catch ex As ArgumentException
                g.DrawString(strValue, fnt, Brushes.Black, rect)
            End Try
        End Sub
    End Class

    ''' <summary>The pages of a run report.</summary>
    Public Class Document
        ''' <summary>
        ''' Each page here is a bitmap at C_Dpi, so the viewer, the printout and the PDF all show
        ''' raster images. ActiveReports keeps Page objects that record drawing operations instead.
        ''' </summary>
        Public ReadOnly Property Pages As New List(Of Bitmap)

        ''' <summary>Prints each page as one image, to strPrinter or, when blank, the default printer.</summary>
        Public Sub Print(ByVal strPrinter As String)
            Dim intPage As Integer = 0
            Using pd As New PrintDocument
                ' ActiveReports' Document.Print takes flags for the print and progress dialogs,
                ' not a printer name. There the printer is chosen through
                ' Document.Printer.PrinterName.
                If Not String.IsNullOrEmpty(strPrinter) Then pd.PrinterSettings.PrinterName = strPrinter
                pd.PrintController = New StandardPrintController
                pd.DefaultPageSettings.Margins = New Margins(0, 0, 0, 0)
                AddHandler pd.PrintPage, Sub(sender As Object, e As PrintPageEventArgs)
                                             Dim bmp As Bitmap = Pages(intPage)
                                             Dim sngScale As Single = Math.Min(e.PageBounds.Width / (bmp.Width / bmp.HorizontalResolution * 100), e.PageBounds.Height / (bmp.Height / bmp.VerticalResolution * 100))
                                             e.Graphics.DrawImage(bmp, 0, 0, bmp.Width / bmp.HorizontalResolution * 100 * sngScale, bmp.Height / bmp.VerticalResolution * 100 * sngScale)
                                             intPage += 1
                                             e.HasMorePages = intPage < Pages.Count
                                         End Sub
                pd.Print()
            End Using
        End Sub

        ''' <summary>Writes the pages to a PDF file, one image a page.</summary>
        Public Sub ExportPdf(ByVal strFile As String)
            ' ActiveReports' Document has no export method of its own. PDF output goes through the
            ' separate PdfExport class instead.
            Using pdf As New PdfDocument
                For Each bmp As Bitmap In Pages
                    Dim page As PdfPage = pdf.AddPage()
                    page.Width = XUnit.FromInch(bmp.Width / bmp.HorizontalResolution)
                    page.Height = XUnit.FromInch(bmp.Height / bmp.VerticalResolution)
                    Using ms As New MemoryStream
                        bmp.Save(ms, ImageFormat.Png)
                        ms.Position = 0
                        Using gfx As XGraphics = XGraphics.FromPdfPage(page), img As XImage = XImage.FromStream(ms)
                            gfx.DrawImage(img, 0, 0, page.Width.Point, page.Height.Point)
                        End Using
                    End Using
                Next
                pdf.Save(strFile)
            End Using
        End Sub
    End Class

    ''' <summary>Shows the pages of a document one under another.</summary>
    Public Class Viewer
        Inherits Panel

        Public Sub New()
            AutoScroll = True
            BackColor = Color.DimGray
        End Sub

        ''' <summary>
        ''' The stub makes this property write-only. In ActiveReports, Viewer.Document can also be
        ''' read back.
        ''' </summary>
        Public WriteOnly Property Document As Document
            Set(ByVal value As Document)
                Controls.Clear()
                Dim intY As Integer = 8
                For Each bmp As Bitmap In value.Pages
                    Dim intW As Integer = CInt(bmp.Width / bmp.HorizontalResolution * 96)
                    Dim intH As Integer = CInt(bmp.Height / bmp.VerticalResolution * 96)
                    Controls.Add(New PictureBox With {.Image = bmp, .SizeMode = PictureBoxSizeMode.Zoom, .Bounds = New Rectangle(8, intY + AutoScrollPosition.Y, intW, intH)})
                    intY += intH + 8
                Next
            End Set
        End Property
    End Class

End Namespace
