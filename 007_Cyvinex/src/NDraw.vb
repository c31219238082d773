Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class NDraw

    ''' <summary>
    ''' 角の丸い四角形のRegionを作成する     
    ''' </summary>
    ''' <param name="Left">region の左上隅の x 座標。</param>
    ''' <param name="Top">region の左上隅の y 座標。</param>
    ''' <param name="Right">region の右下隅の x 座標。</param>
    ''' <param name="Bottom">region の右下隅の y 座標。</param>
    ''' <param name="WidthEllipse">四隅の丸くなっている部分を表す楕円の幅。</param>
    ''' <param name="HeightEllipse">四隅の丸くなっている部分を表す楕円の高さ。</param>
    Public Shared Function CreateRoundRectRgn(ByVal Left As Integer, ByVal Top As Integer, ByVal Right As Integer, ByVal Bottom As Integer, ByVal WidthEllipse As Integer, ByVal HeightEllipse As Integer) As System.Drawing.Region
        Dim path As New System.Drawing.Drawing2D.GraphicsPath()

        'GraphicsPathオブジェクトを作成する
        path.StartFigure()
        path.AddArc(New System.Drawing.Rectangle(Left, Top, WidthEllipse, HeightEllipse), 180, 90)
        path.AddArc(New System.Drawing.Rectangle(Right - WidthEllipse, Top, WidthEllipse, HeightEllipse), -90, 90)
        path.AddArc(New System.Drawing.Rectangle(Right - WidthEllipse, Bottom - HeightEllipse, WidthEllipse, HeightEllipse), 0, 90)
        path.AddArc(New System.Drawing.Rectangle(Left, Bottom - HeightEllipse, WidthEllipse, HeightEllipse), 90, 90)
        path.CloseFigure()
        'GraphicsPathからRegionを作成する
        Dim rgn As New Region(path)
        path.Dispose()
        Return rgn
    End Function

    ''' <summary>
    ''' 角の丸い四角形のGraphicsPathを作成する
    ''' </summary>
    ''' <param name="Left">region の左上隅の x 座標。</param>
    ''' <param name="Top">region の左上隅の y 座標。</param>
    ''' <param name="Right">region の右下隅の x 座標。</param>
    ''' <param name="Bottom">region の右下隅の y 座標。</param>
    ''' <param name="WidthEllipse">四隅の丸くなっている部分を表す楕円の幅。</param>
    ''' <param name="HeightEllipse">四隅の丸くなっている部分を表す楕円の高さ。</param>
    Public Shared Function CreateDrawRoundRectPath(ByVal Left As Integer, ByVal Top As Integer, ByVal Right As Integer, ByVal Bottom As Integer, ByVal WidthEllipse As Integer, ByVal HeightEllipse As Integer) As System.Drawing.Drawing2D.GraphicsPath
        Dim path As New System.Drawing.Drawing2D.GraphicsPath()

        '長方形からGraphicsPathオブジェクトを作成する
        path.StartFigure()
        path.AddArc(New System.Drawing.Rectangle(Left, Top, WidthEllipse, HeightEllipse), 180, 90)
        path.AddArc(New System.Drawing.Rectangle(Right - WidthEllipse, Top, WidthEllipse, HeightEllipse), -90, 90)
        path.AddArc(New System.Drawing.Rectangle(Right - WidthEllipse, Bottom - HeightEllipse, WidthEllipse, HeightEllipse), 0, 90)
        path.AddArc(New System.Drawing.Rectangle(Left, Bottom - HeightEllipse, WidthEllipse, HeightEllipse), 90, 90)
        path.CloseFigure()
        Return path
    End Function


    ''' <summary>
    ''' 角の丸い四角形のRegionを作成する
    ''' </summary>
     Public Shared Function CreateRoundRectRgn(ByVal Rect As Rectangle, _
   ByVal WidthEllipse As Integer, ByVal HeightEllipse As Integer _
) As Region
        Return CreateRoundRectRgn(Rect.Left, Rect.Top, Rect.Right, Rect.Bottom, _
            WidthEllipse, HeightEllipse)
    End Function 'CreateRoundRectRgn


    ''' <summary>
    ''' 角の丸い四角形のRegionを作成する
    ''' </summary>
    Public Shared Function CreateRoundRectRgn(ByVal Rect As Rectangle, _
            ByVal Ellipse As Size) As Region
        Return CreateRoundRectRgn(Rect.Left, Rect.Top, Rect.Right, Rect.Bottom, _
            Ellipse.Width, Ellipse.Height)
    End Function


End Class
