/*
 * Lets the merge screen take media files dropped from outside the application. An
 * ElevatedFileDroper hooked to the main window's handle reports each drop. The point is rescaled
 * by the display's vertical scale, checked against the file list and the empty-state grid,
 * filtered to the listed media extensions and handed to VideoMergeViewModel.AddFile. The hook
 * follows this view's visibility.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Shapes;
using VideoConverter.Help;
using VideoConverter.Mvvm;

namespace VideoConverter.View
{
    /// <summary>
    /// VideoMergeView.xaml 的交互逻辑
    /// </summary>
    public partial class VideoMergeView : System.Windows.Controls.UserControl
    {
        public static readonly DependencyProperty BackMainCommandProperty =
         DependencyProperty.Register("BackMainCommand", typeof(RelayCommand), typeof(VideoMergeView), new PropertyMetadata());


		public VideoMergeView()
		{
			InitializeComponent();
			AllowDrop = true;
			InitializeDragDropEvent();
		}
		public VideoConverter.Mvvm.RelayCommand BackMainCommand
		{
			get { return (VideoConverter.Mvvm.RelayCommand)GetValue(BackMainCommandProperty); }
			set { SetValue(BackMainCommandProperty, value); }
		}
		private void InitializeDragDropEvent()
		{
			// The final value is false, which undoes the constructor's true, so only the droper
			// delivers files.
			this.AllowDrop = false;
			var scale = 1.0;
			ElevatedFileDroper droper = new ElevatedFileDroper();
			// Runs when the main window gets its handle; until then scale stays 1.0.
			Application.Current.MainWindow.SourceInitialized += delegate
			{
				var interopHelper = new System.Windows.Interop.WindowInteropHelper(Application.Current.MainWindow);
				droper.HwndSource = System.Windows.Interop.HwndSource.FromHwnd(interopHelper.Handle);
				scale = droper.HwndSource.CompositionTarget.TransformToDevice.M22;
			};
			this.IsVisibleChanged += (o, e) =>
			{
				// The hook is removed when the view hides and restored when it shows, matching the
				// IsVisible check in the hit tests.
				if ((bool)e.NewValue == false)
					droper.RemoveHook();
				else
					droper.AddHook();
			};
			bool CheckControlContainPoint(Control control, Point point)
			{
				if (IsVisible)
				{
					var transform = control.TransformToAncestor(Application.Current.MainWindow);
					var topLeft = transform.Transform(new Point(0, 0));
					var rect = new Rect(topLeft.X, topLeft.Y, control.ActualWidth, control.ActualHeight);
					return rect.Contains(point);
				}
				return false;
			}
            // Grid is a Panel, not a Control, so it needs its own copy of the bounds test.
            bool CheckControlContainPoint2(Grid control, Point point)
            {
                if (IsVisible)
                {
                    var transform = control.TransformToAncestor(Application.Current.MainWindow);
                    var topLeft = transform.Transform(new Point(0, 0));
                    var rect = new Rect(topLeft.X, topLeft.Y, control.ActualWidth, control.ActualHeight);
                    return rect.Contains(point);
                }
                return false;
            }


            droper.DragDrop += delegate
			{
				// Dividing by the scale converts device pixels to WPF units; for example, (480,
				// 240) at 2.0 becomes (240, 120).
				var transformedPos = new Point(droper.DropPoint.X / scale, droper.DropPoint.Y / scale);
				var fileContainsPoint = CheckControlContainPoint(lbSource, transformedPos);
				var fileContainsPoint2 = CheckControlContainPoint2(gridEmpty, transformedPos);
                if (fileContainsPoint || fileContainsPoint2)
                    if (DataContext is ViewModel.VideoMergeViewModel data)
					{
						 var path = droper.DropFilePaths.Where(x => FileFomatHelper.MediaFormats.Contains(System.IO.Path.GetExtension(x).TrimStart('.').ToLower())).ToArray();

                        data.AddFile(path);
					}


			};
		}
	}
}
