// Stand-in for the vendor's MelreTix pay SDK views and helpers (not available here): the sign-in
// window (a plain window: there is no sign-in service), the review entry of the buy page and the
// image loader for pack URIs. Images are held as object so that the review entry also loads where
// WPF does not run (Mono).
using System;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Imaging;

namespace MelreTix.View
{
    public class LoginView : Window
    {
    }
}

namespace MelreTix.EntityClass.Models
{
    public class CommentModel
    {
        public string Question { get; set; }
        public string Answer { get; set; }
        private object questionImage, answerImage;

        public ImageSource QuestionImage { get => (ImageSource)questionImage; set => questionImage = value; }
        public ImageSource AnswerImage { get => (ImageSource)answerImage; set => answerImage = value; }
    }
}

namespace MelreTix.EntityClass.Tool
{
    public static class ImageExtensions
    {
        /// <summary>The image at the URI, or null where it can't be loaded.</summary>
        public static ImageSource GetBitImageSource(this string uri)
        {
            try
            {
                return new BitmapImage(new Uri(uri, UriKind.RelativeOrAbsolute));
            }
            catch (Exception)
            {
                return null;
            }
        }
    }
}
