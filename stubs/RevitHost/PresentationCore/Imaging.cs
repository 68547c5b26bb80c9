// Stand-in for WPF's image types (PresentationCore: System.Windows.Media), which Mono lacks, as the example host
// (a stand-in for the host program, which runs on WPF) supplies them to its add-ins: the picture of a ribbon button.
// Written from the calls this program makes (ProjectXmlAndImge.DecryptClass, the ribbon of RevitAPIUI); not the
// maker's code. A bitmap image decodes its stream (System.Drawing) when its initialisation ends.
using System;
using System.IO;

namespace System.Windows.Media
{
    /// <summary>A picture.</summary>
    public abstract class ImageSource
    {
        public abstract double Width { get; }
        public abstract double Height { get; }
    }
}

namespace System.Windows.Media.Imaging
{
    /// <summary>When a bitmap image reads its source.</summary>
    public enum BitmapCacheOption { OnLoad = 1 }

    /// <summary>A picture of pixels.</summary>
    public abstract class BitmapSource : ImageSource
    {
        public abstract int PixelWidth { get; }
        public abstract int PixelHeight { get; }
        public override double Width => PixelWidth;
        public override double Height => PixelHeight;
    }

    /// <summary>A picture read from a stream between BeginInit and EndInit.</summary>
    public class BitmapImage : BitmapSource
    {
        private bool _initializing;
        private int _width, _height;

        public BitmapCacheOption CacheOption { get; set; }
        public Stream StreamSource { get; set; }
        public override int PixelWidth => _width;
        public override int PixelHeight => _height;

        public void BeginInit()
        {
            if (_initializing) throw new InvalidOperationException("BeginInit was called already.");
            _initializing = true;
        }

        /// <summary>Decodes the stream; a stream that holds no picture throws.</summary>
        public void EndInit()
        {
            if (!_initializing) throw new InvalidOperationException("BeginInit was not called.");
            _initializing = false;
            if (StreamSource == null) throw new InvalidOperationException("The image has no source.");
            using (var picture = System.Drawing.Image.FromStream(StreamSource))
            {
                _width = picture.Width;
                _height = picture.Height;
            }
        }
    }
}
