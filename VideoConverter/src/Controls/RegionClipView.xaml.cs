/*
 * Shades a video area outside a movable frame and reports both rectangles. The frame is the Border
 * inside the canvas, and a CanvasAdorner attached to it calls CalculateMaskPath. That method
 * measures the frame in canvas coordinates, rebuilds the shading Path and writes VideoRect and
 * ClipVideoRect. Setting ClipVideoRect, from there or from outside, runs OnClipVideoRectChanged,
 * which redraws the same mask and, during manual editing, resizes the frame through the adorner.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media;
using VideoConverter.Adorners;
using Point = System.Windows.Point;
using Rect = System.Windows.Rect;

namespace VideoConverter.Controls;

/// <summary>
/// RegionClipView.xaml 的交互逻辑
/// </summary>
public partial class RegionClipView
{
    /// <summary>
    /// Read only in OnClipVideoRectChanged, where true lets an outside ClipVideoRect resize the
    /// frame.
    /// </summary>
    public static readonly DependencyProperty IsManualEditingProperty =
        DependencyProperty.Register(nameof(IsManualEditing), typeof(bool), typeof(RegionClipView));

    public static readonly DependencyProperty VideoRectProperty =
        DependencyProperty.Register(nameof(VideoRect), typeof(Rect), typeof(RegionClipView));

    /// <summary>
    /// Every change, including the one CalculateMaskPath makes, runs OnClipVideoRectChanged.
    /// </summary>
    public static readonly DependencyProperty ClipVideoRectProperty =
        DependencyProperty.Register(nameof(ClipVideoRect), typeof(Rect), typeof(RegionClipView),
            new PropertyMetadata(default(Rect), ClipVideoRectPropertyChangedCallback));

    private CanvasAdorner canvasAdorner;

    public bool IsManualEditing
    {
        get => (bool)GetValue(IsManualEditingProperty);
        set => SetValue(IsManualEditingProperty, value);
    }

    public Rect VideoRect
    {
        get => (Rect)GetValue(VideoRectProperty);
        set => SetValue(VideoRectProperty, value);
    }

    public Rect ClipVideoRect
    {
        get => (Rect)GetValue(ClipVideoRectProperty);
        set => SetValue(ClipVideoRectProperty, value);
    }

    // 设置长宽矩形蒙板
    private static void ClipVideoRectPropertyChangedCallback(DependencyObject d,
        DependencyPropertyChangedEventArgs e)
    {
        if (d is RegionClipView touchableUserControl)
            touchableUserControl.OnClipVideoRectChanged((Rect)e.NewValue);
    }

    protected virtual void OnClipVideoRectChanged(Rect newClipRect)
    {
        // Rect.Empty is skipped, but a zero-sized Rect is not Empty and still builds a mask.
        if (newClipRect.IsEmpty == false)
        {
            var fullClipGeometry = new RectangleGeometry(new Rect(0, 0, Width, Height));
            var partialClipGeometry = new RectangleGeometry(newClipRect);

            // Exclude subtracts the frame from the whole control area, so the Path shades only
            // what lies outside the frame.
            var maskGeometry = Geometry.Combine(fullClipGeometry, partialClipGeometry,
                GeometryCombineMode.Exclude, null);

            maskPath.Data = maskGeometry;

            if (maskGeometry.Bounds.IsEmpty == false)
                maskPath.Margin = new Thickness(maskGeometry.Bounds.X, maskGeometry.Bounds.Y,
                    maskGeometry.Bounds.Right, maskGeometry.Bounds.Bottom);

            // 启动手动编辑模式后不为空
            if (IsManualEditing && canvasAdorner != null)
                if (newClipRect.Size != border.RenderSize)
                {
                    // The size check stops a round trip: when the value came from
                    // CalculateMaskPath the frame already has that size, so the adorner is not
                    // asked to resize it again.
                    canvasAdorner.SetSize(newClipRect.Size);
                    border.InvalidateVisual();
                }
        }
    }

    public RegionClipView()
    {
        InitializeComponent();

        var adornerLayer = AdornerLayer.GetAdornerLayer(border);
        // The adorner receives CalculateMaskPath as its AdornerAction, which is how frame edits
        // reach the mask and the two rectangles.
        canvasAdorner = new CanvasAdorner(border)
        {
            AdornerAction = CalculateMaskPath
        };
        adornerLayer.Add(canvasAdorner);
    }

    private void CalculateMaskPath()
    {
        // Example: a 640x360 control with the frame at canvas point (100,50) sized 200x100 gives
        // VideoRect 0,0,640,360 and ClipVideoRect 100,50,200,100.
        var fullClipGeometry = new Rect(0, 0, Width, Height);
        // TranslatePoint maps the frame's top-left corner into canvas coordinates, the same space
        // the full-area rectangle uses.
        var startPoint = border.TranslatePoint(new Point(0, 0), canvas);
        var clipRect = new Rect(startPoint.X, startPoint.Y, border.ActualWidth, border.ActualHeight);

        var rectangleGeometry1 = new RectangleGeometry(fullClipGeometry);
        var rectangleGeometry2 = new RectangleGeometry(clipRect);

        var maskGeometry = Geometry.Combine(rectangleGeometry1, rectangleGeometry2,
            GeometryCombineMode.Exclude, null);

        maskPath.Data = maskGeometry;

        if (maskGeometry.Bounds.IsEmpty == false)
            maskPath.Margin = new Thickness(maskGeometry.Bounds.X, maskGeometry.Bounds.Y,
                maskGeometry.Bounds.Right, maskGeometry.Bounds.Bottom);

        VideoRect = fullClipGeometry;
        // Setting ClipVideoRect last fires its callback, which repeats the mask and, during manual
        // editing, compares sizes as described above.
        ClipVideoRect = clipRect;
    }
}
