' Provides form helpers: painting a form with rounded corners and a fading shadow, counting
' occurrences of a substring, and reading a grid column name by index. The only state involved is
' the module field voffset_schatten, which sets the shadow width.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Drawing.Graphics
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Public Class Class_Allgemein

    ''' <summary>
    ''' Must be called from a Paint handler because it draws on e.Graphics. The region path joins
    ''' four straight edges with quarter-circle arcs of diameter 2r; for example, r=10 gives 20×20
    ''' arcs that clip each corner.
    ''' </summary>
    Sub form_rounded_corners(ByVal f As System.Windows.Forms.Form, ByVal r As Integer, ByVal e As PaintEventArgs)
        Dim di As Integer
        Dim rect As New Rectangle(0, 0, f.Width, f.Height - 70)
        Dim brush_o As LinearGradientBrush
        Dim brush_u As LinearGradientBrush
        Dim p As New System.Drawing.Drawing2D.GraphicsPath

        Dim h As Integer = f.Height
        Dim w As Integer = f.Width
        di = r * 2 'rounded angle

        p.AddLine(r, 0, w - r, 0)
        p.AddArc(w - di, 0, di, di, 270, 90)
        p.AddLine(w, r, w, h - r)
        p.AddArc(w - di, h - di, di, di, 0, 90)
        p.AddLine(w - r, h, r, h)
        p.AddArc(0, h - di, di, di, 90, 90)
        p.AddLine(0, h - r, 0, r)
        p.AddArc(0, 0, di, di, 180, 90)

        f.Region = New Region(p)
        ' Pixels painted WhiteSmoke become transparent. The corner squares therefore vanish, and
        ' the DarkGray-to-WhiteSmoke gradients fade out along the bottom and right edges.
        f.TransparencyKey = Color.WhiteSmoke

        rect = New Rectangle(0, f.Height - voffset_schatten, voffset_schatten, f.Height)
        e.Graphics.FillRectangle(Brushes.WhiteSmoke, rect)

        rect = New Rectangle(f.Width - voffset_schatten, 0, f.Width, voffset_schatten)
        e.Graphics.FillRectangle(Brushes.WhiteSmoke, rect)

        rect = New Rectangle(voffset_schatten, f.Height - voffset_schatten, f.Width, f.Height)
        brush_u = New LinearGradientBrush(rect, Color.DarkGray, Color.WhiteSmoke, LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(brush_u, rect)
        brush_u.Dispose()

        rect = New Rectangle(f.Width - voffset_schatten, voffset_schatten, f.Width, f.Height)
        brush_o = New LinearGradientBrush(rect, Color.DarkGray, Color.WhiteSmoke, LinearGradientMode.Horizontal)
        e.Graphics.FillRectangle(brush_o, rect)
        brush_o.Dispose()

    End Sub


    ''' <summary>
    ''' Counts case-sensitive matches. After each hit, the search resumes one character past the
    ''' match start, so overlaps count: aaa with aa gives 2. Empty text returns 0.
    ''' </summary>
    Function instr_count(ByVal xtext As String, ByVal xzeichen As String) As Integer
        Dim xreturn As Integer = 0

        If xtext = "" Then
            Exit Function
        End If

        Dim pos As Integer
        Dim xcount As Integer = 0

        Dim x_rest As String = xtext
        pos = 1
        While pos > 0
            pos = InStr(1, x_rest, xzeichen, vbBinaryCompare)
            If pos > 0 Then
                xcount = xcount + 1
                x_rest = Mid(x_rest, pos + 1)
            Else
                pos = -1
            End If
        End While

        xreturn = xcount

        Return xreturn
    End Function


    Function gridview_get_columname(ByVal xdatagridview As System.Windows.Forms.DataGridView, ByVal xcolumn As Integer) As String
        Dim xreturn As String = ""

        ' Any failure, such as an index outside the column collection, is swallowed and yields an
        ' empty string.
        Try
            Dim column As DataGridViewColumn = xdatagridview.Columns(xcolumn)
            xreturn = column.Name
        Catch ex As Exception

        End Try

        Return xreturn
    End Function

End Class
