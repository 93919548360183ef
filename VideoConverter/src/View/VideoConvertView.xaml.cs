/*
 * Lets the format conversion screen accept dropped media files and sizes its conversion combo box
 * to suit the interface language. Drops arrive through an ElevatedFileDroper on the main window's
 * handle. They are rescaled, hit-tested against the file list and the empty grid, filtered by
 * extension and passed to the VideoConvertViewModel. The combo box width is set once at
 * construction and again on every language change event.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Shapes;
using VideoConverter.Help;
using VideoConverter.Language;
using VideoConverter.Mvvm;

namespace VideoConverter.View
{
	/// <summary>
	/// VideoConvertView.xaml 的交互逻辑
	/// </summary>
	public partial class VideoConvertView : UserControl
	{
		public static readonly DependencyProperty BackMainCommandProperty =
	DependencyProperty.Register("BackMainCommand", typeof(RelayCommand), typeof(VideoConvertView), new PropertyMetadata());

		public VideoConvertView()
		{
			InitializeComponent();
			AllowDrop = true;
			InitializeDragDropEvent();
			// The event is static, so the width follows language switches made while the view
			// exists; switching from en-US to ru-RU widens the box from 220 to 280.
			LanguageHelper.LanguageEvent += LanguageHelper_LanguageEvent;
			ConversionComBoBoxWidth();
		}
		private void ConversionComBoBoxWidth()
		{
			// Any language not listed here keeps whatever width the box already has.
			if (LanguageHelper.Getlanguage == "ru-RU")
				ConversionComBoBox.Width = 280;
			else if (LanguageHelper.Getlanguage == "zh-CN")
				ConversionComBoBox.Width = 140;
			else if (LanguageHelper.Getlanguage == "pt-PT")
				ConversionComBoBox.Width = 260;
			else if (LanguageHelper.Getlanguage == "es-ES")
				ConversionComBoBox.Width = 260;
			else if (LanguageHelper.Getlanguage == "vi-VN")
				ConversionComBoBox.Width = 250;
			else if (LanguageHelper.Getlanguage == "en-US")
				ConversionComBoBox.Width = 220;
			else if (LanguageHelper.Getlanguage == "fr-FR")
				ConversionComBoBox.Width = 220;
			else if (LanguageHelper.Getlanguage == "de-DE")
				ConversionComBoBox.Width = 220;
			else if (LanguageHelper.Getlanguage == "ja-JP")
				ConversionComBoBox.Width = 180;
			else if (LanguageHelper.Getlanguage == "ko-KR")
				ConversionComBoBox.Width = 150;
			else if (LanguageHelper.Getlanguage == "th-TH")
				ConversionComBoBox.Width = 160;
		}
		private void LanguageHelper_LanguageEvent()
		{
			ConversionComBoBoxWidth();

		}
		public VideoConverter.Mvvm.RelayCommand BackMainCommand
		{
			get { return (VideoConverter.Mvvm.RelayCommand)GetValue(BackMainCommandProperty); }
			set { SetValue(BackMainCommandProperty, value); }
		}
		private void TextBox_IsVisibleChanged(object sender, DependencyPropertyChangedEventArgs e)
		{
			// Selecting all and focusing when the box appears lets the user overwrite the value
			// just by typing.
			if ((bool)e.NewValue)
			{ ((TextBox)sender).SelectAll(); ((TextBox)sender).Focus(); }
		}

		private void InitializeDragDropEvent()
		{
			// Overrides the true set in the constructor, so drops reach this view only through the
			// droper and never through WPF's drop events.
			this.AllowDrop = false;
			var scale = 1.0;
			ElevatedFileDroper droper = new ElevatedFileDroper();
			Application.Current.MainWindow.SourceInitialized += delegate
			{
				var interopHelper = new System.Windows.Interop.WindowInteropHelper(Application.Current.MainWindow);
				droper.HwndSource = System.Windows.Interop.HwndSource.FromHwnd(interopHelper.Handle);
				// M22 is the vertical device scale, for example 1.25 at 120 DPI; it is used below
				// to turn device pixels into WPF units.
				scale = droper.HwndSource.CompositionTarget.TransformToDevice.M22;
			};
			this.IsVisibleChanged += (o, e) =>
			{
				if ((bool)e.NewValue == false)
					droper.RemoveHook();
				else
					droper.AddHook();
			};
			bool CheckControlContainPoint(Control control, Point point)
			{
				// A hidden view never claims a drop, even while a hook is still attached.
				if (IsVisible)
				{
					var transform = control.TransformToAncestor(Application.Current.MainWindow);
					var topLeft = transform.Transform(new Point(0, 0));
					var rect = new Rect(topLeft.X, topLeft.Y, control.ActualWidth, control.ActualHeight);
					return rect.Contains(point);
				}
				return false;
			}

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
				// At a scale of 1.25, a drop at device point (250, 500) is tested as (200, 400).
				var transformedPos = new Point(droper.DropPoint.X / scale, droper.DropPoint.Y / scale);
				var fileContainsPoint = CheckControlContainPoint(lbSource, transformedPos);
				var fileContainsPoint2 = CheckControlContainPoint2(gridEmpty, transformedPos);
				if (fileContainsPoint || fileContainsPoint2)
					if (DataContext is ViewModel.VideoConvertViewModel data)
					{
						// Paths whose extension is not in MediaFormats are dropped; AddFile
						// receives the rest, which may be an empty array.
						var path = droper.DropFilePaths.Where(x => FileFomatHelper.MediaFormats.Contains(System.IO.Path.GetExtension(x).TrimStart('.').ToLower())).ToArray();
						data.AddFile(path);
					}
			};


		}
	}
}
