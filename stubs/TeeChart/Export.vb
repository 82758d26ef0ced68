' Stand-in for Steema TeeChart (chart export): writes what the chart paints as a real JPEG file, or
' as a one-page PDF holding that JPEG. Written from the FUTURE callers; not the vendor's code.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text

Namespace Steema.TeeChart

    ''' <summary>
    ''' Export.Image leads to JPEG and PDF formats that share one chart. A width or height of zero
    ''' falls back to the chart's own size. PDF first saves a quality-95 JPEG into memory, then
    ''' records each object's byte offset for the cross-reference table.
    ''' </summary>
    Public Class Export
        Public ReadOnly Property Image As ImageExport
        Friend Sub New(c As TChart)
            Image = New ImageExport(c)
        End Sub
    End Class

    Public Class ImageExport
        Public ReadOnly Property JPEG As JPEGFormat
        Public ReadOnly Property PDF As PDFFormat
        Friend Sub New(c As TChart)
            JPEG = New JPEGFormat(c)
            PDF = New PDFFormat(c)
        End Sub
    End Class

    Public Class JPEGFormat
        Private ReadOnly m_Chart As TChart
        Public Property Width As Integer
        Public Property Height As Integer
        ''' <summary>1 (smallest file) to 100 (best picture).</summary>
        Public Property Quality As Integer = 95

        Friend Sub New(c As TChart)
            m_Chart = c
        End Sub

        Public Sub Save(fileName As String)
            Using fs As New FileStream(fileName, FileMode.Create)
                Save(fs)
            End Using
        End Sub

        Public Sub Save(stream As Stream)
            Dim w = If(Width > 0, Width, m_Chart.Width), h = If(Height > 0, Height, m_Chart.Height)
            Using bmp = m_Chart.RenderBitmap(w, h)
                Dim codec = ImageCodecInfo.GetImageEncoders().First(Function(c) c.FormatID = ImageFormat.Jpeg.Guid)
                Using ps As New EncoderParameters(1)
                    ps.Param(0) = New EncoderParameter(Global.System.Drawing.Imaging.Encoder.Quality, CLng(Math.Max(1, Math.Min(Quality, 100))))
                    bmp.Save(stream, codec, ps)
                End Using
            End Using
        End Sub
    End Class

    Public Class PDFFormat
        Private ReadOnly m_Chart As TChart
        Public Property Width As Integer
        Public Property Height As Integer

        Friend Sub New(c As TChart)
            m_Chart = c
        End Sub

        ''' <summary>Writes a PDF with one page the size of the picture, showing it.</summary>
        Public Sub Save(fileName As String)
            Dim jpeg As New JPEGFormat(m_Chart) With {.Width = If(Width > 0, Width, m_Chart.Width), .Height = If(Height > 0, Height, m_Chart.Height), .Quality = 95}
            Dim img() As Byte
            Using ms As New MemoryStream()
                jpeg.Save(ms)
                img = ms.ToArray()
            End Using
            Dim w = jpeg.Width, h = jpeg.Height
            Dim content = String.Format("q {0} 0 0 {1} 0 0 cm /Im1 Do Q", w, h)
            Dim latin = Encoding.GetEncoding("ISO-8859-1")
            Using fs As New FileStream(fileName, FileMode.Create)
                Dim offsets As New List(Of Long)
                Dim put = Sub(s As String)
                              Dim b = latin.GetBytes(s)
                              fs.Write(b, 0, b.Length)
                          End Sub
                put("%PDF-1.4" & vbLf)
                Dim objects = {
                    "<< /Type /Catalog /Pages 2 0 R >>",
                    "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
                    String.Format("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 {0} {1}] /Resources << /XObject << /Im1 5 0 R >> >> /Contents 4 0 R >>", w, h),
                    String.Format("<< /Length {0} >>" & vbLf & "stream" & vbLf & "{1}" & vbLf & "endstream", content.Length, content)}
                For i = 0 To objects.Length - 1
                    offsets.Add(fs.Position)
                    put(String.Format("{0} 0 obj" & vbLf & "{1}" & vbLf & "endobj" & vbLf, i + 1, objects(i)))
                Next
                offsets.Add(fs.Position)
                put(String.Format("5 0 obj" & vbLf & "<< /Type /XObject /Subtype /Image /Width {0} /Height {1} /ColorSpace /DeviceRGB /BitsPerComponent 8 /Filter /DCTDecode /Length {2} >>" & vbLf & "stream" & vbLf, w, h, img.Length))
                fs.Write(img, 0, img.Length)
                put(vbLf & "endstream" & vbLf & "endobj" & vbLf)
                Dim xref = fs.Position
                put("xref" & vbLf & "0 6" & vbLf & "0000000000 65535 f " & vbLf)
                For Each o In offsets
                    put(o.ToString("0000000000") & " 00000 n " & vbLf)
                Next
                put(String.Format("trailer" & vbLf & "<< /Size 6 /Root 1 0 R >>" & vbLf & "startxref" & vbLf & "{0}" & vbLf & "%%EOF" & vbLf, xref))
            End Using
        End Sub
    End Class

    Public Enum DateTimeSteps
        OneDay
        TwoDays
    End Enum

    Public NotInheritable Class Utils
        Private Sub New()
        End Sub

        ''' <summary>The length of a date step, in days.</summary>
        Public Shared Function GetDateTimeStep(stp As DateTimeSteps) As Double
            ' This stub knows only one- and two-day steps, and any other value gives one day;
            ' TeeChart's DateTimeSteps runs from milliseconds up to years.
            Return If(stp = DateTimeSteps.TwoDays, 2.0, 1.0)
        End Function
    End Class

End Namespace
