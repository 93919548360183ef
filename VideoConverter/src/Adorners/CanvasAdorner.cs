/*
 * Draws eight round handles around a child of a Canvas, lets the user move that child by dragging
 * inside its outline, and lets the user resize it by dragging a handle, within the bounds of the
 * parent Canvas. The constructor builds the handles, puts them in one transparent Grid that is the
 * adorner's only visual child, and wires up the mouse and DragDelta handlers. Moving relies on
 * IsDrag and pressPoint, which are set on mouse down and cleared on mouse up. Resizing reads each
 * handle's Tag to choose which edges move. After each move or resize step, AdornerAction is
 * invoked. The adorned element must be a FrameworkElement whose Parent is a Canvas, because both
 * handlers cast to those types and use the results.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Shapes;

namespace VideoConverter.Adorners {
    public class CanvasAdorner : Adorner {
        /// <summary>
        /// Callback run after every move or resize step; when it is null, nothing is notified.
        /// </summary>
        public System.Action AdornerAction { get; set; }
        private Thumb _leftThumb;
        private Thumb _topThumb;
        private Thumb _rightThumb;
        private Thumb _bottomThumb;
        private Thumb _lefTopThumb;
        private Thumb _rightTopThumb;
        private Thumb _rightBottomThumb;
        private Thumb _leftbottomThumb;
        private Grid _grid;
        private UIElement _adornedElement;
        /// <summary>
        /// True from a left-button press on the grid until the next mouse-up on it; _grid_MouseMove
        /// moves the element only while it is set.
        /// </summary>
        public bool IsDrag;
        /// <summary>
        /// Press position in adorner coordinates; each move offsets the element by how far the
        /// pointer now is from this point.
        /// </summary>
        public Point pressPoint = new Point(0, 0);
        public CanvasAdorner(UIElement adornedElement) : base(adornedElement) {
            this._adornedElement = adornedElement;
            // Each handle's alignments pin it to an edge midpoint or a corner of the grid. Its Tag
            // tells Thumb_DragDelta which edges it moves, and its cursor shows the resize
            // direction.
            _leftThumb = new Thumb();
            _leftThumb.HorizontalAlignment = HorizontalAlignment.Left;
            _leftThumb.VerticalAlignment = VerticalAlignment.Center;
            _leftThumb.Tag = MouseLocationEnum.Left;
            _leftThumb.Cursor = Cursors.SizeWE;

            _topThumb = new Thumb();
            _topThumb.HorizontalAlignment = HorizontalAlignment.Center;
            _topThumb.VerticalAlignment = VerticalAlignment.Top;
            _topThumb.Tag = MouseLocationEnum.Top;
            _topThumb.Cursor = Cursors.SizeNS;

            _rightThumb = new Thumb();
            _rightThumb.HorizontalAlignment = HorizontalAlignment.Right;
            _rightThumb.VerticalAlignment = VerticalAlignment.Center;
            _rightThumb.Tag = MouseLocationEnum.Right;
            _rightThumb.Cursor = Cursors.SizeWE;

            _bottomThumb = new Thumb();
            _bottomThumb.HorizontalAlignment = HorizontalAlignment.Center;
            _bottomThumb.VerticalAlignment = VerticalAlignment.Bottom;
            _bottomThumb.Tag = MouseLocationEnum.Bottom;
            _bottomThumb.Cursor = Cursors.SizeNS;

            _lefTopThumb = new Thumb();
            _lefTopThumb.HorizontalAlignment = HorizontalAlignment.Left;
            _lefTopThumb.VerticalAlignment = VerticalAlignment.Top;
            _lefTopThumb.Tag = MouseLocationEnum.LeftTop;
            _lefTopThumb.Cursor = Cursors.SizeNWSE;

            _rightTopThumb = new Thumb();
            _rightTopThumb.HorizontalAlignment = HorizontalAlignment.Right;
            _rightTopThumb.VerticalAlignment = VerticalAlignment.Top;
            _rightTopThumb.Tag = MouseLocationEnum.RightTop;
            _rightTopThumb.Cursor = Cursors.SizeNESW;

            _rightBottomThumb = new Thumb();
            _rightBottomThumb.HorizontalAlignment = HorizontalAlignment.Right;
            _rightBottomThumb.VerticalAlignment = VerticalAlignment.Bottom;
            _rightBottomThumb.Tag = MouseLocationEnum.RightBottom;
            _rightBottomThumb.Cursor = Cursors.SizeNWSE;

            _leftbottomThumb = new Thumb();
            _leftbottomThumb.HorizontalAlignment = HorizontalAlignment.Left;
            _leftbottomThumb.VerticalAlignment = VerticalAlignment.Bottom;
            _leftbottomThumb.Tag = MouseLocationEnum.LeftBottom;
            _leftbottomThumb.Cursor = Cursors.SizeNESW;

            // A Transparent background, unlike a null one, is hit-testable, so a press anywhere
            // inside the outline reaches _grid_MouseDown and starts a move.
            _grid = new Grid() { Background = Brushes.Transparent };
            _grid.Children.Add(_leftThumb);
            _grid.Children.Add(_topThumb);
            _grid.Children.Add(_rightThumb);
            _grid.Children.Add(_bottomThumb);
            _grid.Children.Add(_lefTopThumb);
            _grid.Children.Add(_rightTopThumb);
            _grid.Children.Add(_rightBottomThumb);
            _grid.Children.Add(_leftbottomThumb);
            // Registers the grid as the adorner's single visual child, which GetVisualChild and
            // VisualChildrenCount then report.
            AddVisualChild(_grid);

            // All eight handles share the 12x12 size, the ellipse template from GetFactory and the
            // one DragDelta handler, which tells them apart by Tag.
            foreach (Thumb child in _grid.Children) {
                child.Width = 12;
                child.Height = 12;
                child.Background = Brushes.Green;
                child.Template = new ControlTemplate(typeof(Thumb)) { VisualTree = this.GetFactory(new SolidColorBrush(Colors.White)) };
                child.DragDelta += new DragDeltaEventHandler(this.Thumb_DragDelta);
            }

            _grid.MouseDown += new MouseButtonEventHandler(this._grid_MouseDown);
            _grid.MouseMove += new MouseEventHandler(this._grid_MouseMove);
            _grid.MouseUp += new MouseButtonEventHandler(this._grid_MouseUp);
        }

        private void _grid_MouseDown(object sender, MouseButtonEventArgs e) {
            if (e.LeftButton == MouseButtonState.Pressed) {
                IsDrag = true;
                pressPoint = e.GetPosition(this);
            }
        }
        private void _grid_MouseMove(object sender, MouseEventArgs e) {
            if (IsDrag && e.LeftButton == MouseButtonState.Pressed) {
                FrameworkElement element = _adornedElement as FrameworkElement;
                Canvas parent = element.Parent as Canvas;
                // An unset Canvas.Left or Canvas.Top reads as NaN, so it counts as 0.
                double left = double.IsNaN(Canvas.GetLeft(element)) ? 0 : Canvas.GetLeft(element);
                double top = double.IsNaN(Canvas.GetTop(element)) ? 0 : Canvas.GetTop(element);

                System.Console.WriteLine(Canvas.GetLeft(element)+"  "+ Canvas.GetTop(element)+ Canvas.GetRight(element)+"  "+ Canvas.GetBottom(element));
                Point pPoint = e.GetPosition(this);
                // X1 and X2 are the proposed new left and top: the current offset plus the pointer
                // travel since the press. Example: left 50, pressed at X 10, pointer now at X 25
                // gives X1 = 65.
                double X1 = left + (pPoint.X - pressPoint.X);
                double X2 = top + (pPoint.Y - pressPoint.Y);
                // Each axis is checked on its own, so at one canvas edge the element can still
                // slide along the other axis. A step that would cross the canvas is dropped, not
                // shortened: with a parent 400 wide and an element 100 wide, X1 = 320 gives 420 >
                // 400, so Left stays as it was.
                if (X1 >= 0 && element.ActualWidth+X1 <= parent.ActualWidth)
                {
                    Canvas.SetLeft(element,X1);
                }
                if (X2 >= 0 && element.ActualHeight + X2 <= parent.ActualHeight)
                {
                    Canvas.SetTop(element, X2);
                }
                AdornerAction?.Invoke();
            }
        }
        /// <summary>
        /// A mouse-up with any button ends the move.
        /// </summary>
        private void _grid_MouseUp(object sender, MouseButtonEventArgs e) {
            IsDrag = false;
        }
        protected override Visual GetVisualChild(int index) {
            return _grid;
        }
        protected override int VisualChildrenCount {
            get { return 1; }
        }
        protected override Size ArrangeOverride(Size finalSize) {
            // Arranges the grid half a handle (6 units) beyond the element on every side, so
            // handles aligned to the grid's edges sit centred on the element's outline. Example: a
            // 100x60 element gives a grid at (-6,-6) sized 112x72.
            _grid.Arrange(new Rect(new Point(-this._leftThumb.Width / 2, -this._leftThumb.Height / 2), new Size(finalSize.Width + this._leftThumb.Width, finalSize.Height + this._leftThumb.Height)));
            return finalSize;
        }

        /// <summary>
        /// Left and top edges move by shifting Canvas.Left or Canvas.Top and changing the size by
        /// the opposite amount, which keeps the far edge still. Right and bottom edges change only
        /// Width or Height. A step that breaks the minimum size or the canvas bounds is skipped for
        /// that axis.
        /// </summary>
        private void Thumb_DragDelta(object sender, DragDeltaEventArgs e) {
            // The minimum applies to both width and height.
            int minWidth = 40;
            FrameworkElement element = _adornedElement as FrameworkElement;
            Canvas parent = element.Parent as Canvas;

            System.Console.WriteLine(Canvas.GetLeft(element) + "  " + Canvas.GetTop(element) + Canvas.GetRight(element) + "  " + Canvas.GetBottom(element));
            // left and top are where the element would sit if its left or top edge followed the
            // drag. An unset position counts as 0, and the change is added to it.
            double left = (double.IsNaN(Canvas.GetLeft(element)) ? 0 : Canvas.GetLeft(element)) + e.HorizontalChange;
            double top = (double.IsNaN(Canvas.GetTop(element)) ? 0 : Canvas.GetTop(element)) + e.VerticalChange;
            // The Tag set in the constructor picks the branch; the handle that raised the event is
            // the sender.
            switch ((MouseLocationEnum)(sender as Thumb).Tag) {
                case MouseLocationEnum.LeftTop:
                    // Position and size are tested separately, so one can change without the other
                    // when their limits differ. Example: Width 100 and HorizontalChange 20 give
                    // Left +20 and Width 80; with Width 50, 50 - 20 = 30 < 40, so neither changes.
                    if(left >= 0 && element.Width - e.HorizontalChange >= minWidth){
                        Canvas.SetLeft(element, left);
                    }if (top >= 0 && element.Height - e.VerticalChange >= minWidth)
                    {
                        Canvas.SetTop(element, top);
                    }
                    if ((element.Width - e.HorizontalChange >= minWidth) && (element.Width - e.HorizontalChange < parent.ActualWidth) && (left >= 0))
                    {
                        element.Width -= e.HorizontalChange;
                    }
                    if ((element.Height - e.VerticalChange >= minWidth) && (element.Height - e.VerticalChange < parent.ActualHeight) && (top >= 0))
                    {
                        element.Height -= e.VerticalChange;
                    }
                    break;
                case MouseLocationEnum.Top:
                    if (top >= 0 && element.Height - e.VerticalChange >= minWidth)
                    {
                        Canvas.SetTop(element, top);
                    }
                    if ((element.Height - top <= parent.ActualHeight) && (element.Height - e.VerticalChange <= parent.ActualHeight) && (element.Height - e.VerticalChange >= minWidth) && (top >= 0))
                    {
                        element.Height -= e.VerticalChange;
                    }
                    break;
                case MouseLocationEnum.RightTop:
                    if (top >= 0 && element.Height - e.VerticalChange >= minWidth)
                    {
                        Canvas.SetTop(element, top);
                    }
                    if ((element.Width + e.HorizontalChange <= parent.ActualWidth) && (element.Width + left <= parent.ActualWidth) && (element.Width + e.HorizontalChange >= minWidth))
                    {
                        element.Width += e.HorizontalChange;
                    }
                    if ((element.Height - e.VerticalChange <= parent.ActualHeight) && (element.Height - top <= parent.ActualHeight) && (element.Height - e.VerticalChange >= minWidth) && (top >= 0))
                    {
                        element.Height -= e.VerticalChange;
                    }break;
                case MouseLocationEnum.Left:
                    if (left >= 0 && element.Width - e.HorizontalChange >= minWidth)
                    {
                        Canvas.SetLeft(element, left);
                    }
                    if ((element.Width - e.HorizontalChange <= parent.ActualWidth) && (element.Width - left <= parent.ActualWidth) && (element.Width - e.HorizontalChange >= minWidth) && (left >= 0))
                    {
                        element.Width -= e.HorizontalChange;
                    }
                    break;
                // Only Width changes and Canvas.Left stays put. Example: parent 400 wide, Width
                // 100, change +30 gives 130, which is allowed if Width + left is also within 400.
                case MouseLocationEnum.Right:
                    if ((element.Width + e.HorizontalChange <= parent.ActualWidth) && (element.Width + left <= parent.ActualWidth) && (element.Width + e.HorizontalChange >= minWidth))
                    {
                        element.Width += e.HorizontalChange;
                    }
                    break;
                case MouseLocationEnum.LeftBottom:
                    if (left >= 0 && element.Width - e.HorizontalChange >= minWidth)
                    {
                        Canvas.SetLeft(element, left);
                    }
                    if ((element.Width - e.HorizontalChange <= parent.ActualWidth) && (element.Width - left <= parent.ActualWidth) && (element.Width - e.HorizontalChange >= minWidth) && (left >= 0))
                    {
                        element.Width -= e.HorizontalChange;
                    }
                    // The height test here and in RightBottom uses a strict <, while Bottom uses
                    // <=, so from these corners the element cannot reach exactly the canvas
                    // height.
                    if ((element.Height + e.VerticalChange < parent.ActualHeight) && (element.Height + top <= parent.ActualHeight) && (element.Height + e.VerticalChange >= minWidth))
                    {
                        element.Height += e.VerticalChange;
                    }
                    break;
                case MouseLocationEnum.Bottom:
                    if ((element.Height + e.VerticalChange <= parent.ActualHeight) && (element.Height + top <= parent.ActualHeight) && (element.Height + e.VerticalChange >= minWidth))
                    {
                        element.Height += e.VerticalChange;
                    }
                    break;
                case MouseLocationEnum.RightBottom:
                    if ((element.Width + left <= parent.ActualWidth) && (element.Width + e.HorizontalChange <= parent.ActualWidth) && (element.Width + e.HorizontalChange >= minWidth))
                    {
                        element.Width += e.HorizontalChange;
                    }
                    if ((element.Height + top <= parent.ActualHeight) && (element.Height + e.VerticalChange < parent.ActualHeight) && (element.Height + e.VerticalChange >= minWidth))
                    {
                        element.Height += e.VerticalChange;
                    }
                    break;
            }
            // Runs after every drag step, even when no limit allowed a change.
            AdornerAction?.Invoke();
        }

        /// <summary>
        /// Builds the handle template: an ellipse filled with the given brush and a 1-unit grey
        /// outline, sized by the Thumb's 12x12.
        /// </summary>
        private FrameworkElementFactory GetFactory(Brush back) {
            FrameworkElementFactory factory = new FrameworkElementFactory(typeof(Ellipse));
            factory.SetValue(Ellipse.FillProperty, back);
            factory.SetValue(Ellipse.StrokeProperty, new SolidColorBrush((Color)ColorConverter.ConvertFromString("#999999")));
            factory.SetValue(Ellipse.StrokeThicknessProperty, 1.0);
            return factory;
        }

        /// <summary>
        /// Sets the size directly, without the canvas and minimum checks that Thumb_DragDelta
        /// applies, then lays the handle grid out again for the new size.
        /// </summary>
        public void SetSize(Size size) {
            _adornedElement.RenderSize = size;
            (_adornedElement as FrameworkElement).Width = size.Width;
            (_adornedElement as FrameworkElement).Height = size.Height;
            this.ArrangeOverride(size);
        }
    }
}
