// Stands in for WriteableBitmapEx (WriteableBitmapExtensions), which the package registry does not
// serve. The waveform renderer draws with these: a filled polygon, a line, and a crop, flip and blit
// that mirror the top half of a waveform into the lower half. They work on 32-bit (B,G,R,A) bitmaps,
// with colours premultiplied by alpha as Pbgra32 holds them.
using System;
using System.Windows;
using System.Windows.Media;

namespace System.Windows.Media.Imaging
{
    public static class WriteableBitmapExtensions
    {
        /// <summary>Horizontal mirrors the rows (top becomes bottom); Vertical mirrors the columns.</summary>
        public enum FlipMode { Vertical, Horizontal }

        private static int ToPixel(Color color)
        {
            int a = color.A;
            return (a << 24) | ((color.R * a / 255) << 16) | ((color.G * a / 255) << 8) | (color.B * a / 255);
        }

        private static int[] GetPixels(WriteableBitmap bmp)
        {
            var pixels = new int[bmp.PixelWidth * bmp.PixelHeight];
            bmp.CopyPixels(pixels, bmp.PixelWidth * 4, 0);
            return pixels;
        }

        private static void SetPixels(WriteableBitmap bmp, int[] pixels)
        {
            bmp.WritePixels(new Int32Rect(0, 0, bmp.PixelWidth, bmp.PixelHeight), pixels, bmp.PixelWidth * 4, 0);
        }

        /// <summary>Fills the polygon given as x1, y1, x2, y2, ... (even-odd rule).</summary>
        public static void FillPolygon(this WriteableBitmap bmp, int[] points, Color color)
        {
            int w = bmp.PixelWidth, h = bmp.PixelHeight, n = points.Length / 2;
            if (n < 3) return;
            int[] pixels = GetPixels(bmp);
            int c = ToPixel(color);
            var xs = new double[n];
            for (int y = 0; y < h; y++)
            {
                int count = 0;
                double sy = y + 0.5;
                for (int i = 0; i < n; i++)
                {
                    int j = (i + 1) % n;
                    double y1 = points[i * 2 + 1], y2 = points[j * 2 + 1];
                    if ((y1 <= sy && y2 > sy) || (y2 <= sy && y1 > sy))
                    {
                        double x1 = points[i * 2], x2 = points[j * 2];
                        xs[count++] = x1 + (sy - y1) * (x2 - x1) / (y2 - y1);
                    }
                }
                Array.Sort(xs, 0, count);
                for (int k = 0; k + 1 < count; k += 2)
                {
                    int from = Math.Max(0, (int)Math.Ceiling(xs[k] - 0.5));
                    int to = Math.Min(w - 1, (int)Math.Floor(xs[k + 1] - 0.5));
                    for (int x = from; x <= to; x++) pixels[y * w + x] = c;
                }
            }
            SetPixels(bmp, pixels);
        }

        /// <summary>Draws a one-pixel line between two points.</summary>
        public static void DrawLine(this WriteableBitmap bmp, int x1, int y1, int x2, int y2, Color color)
        {
            int w = bmp.PixelWidth, h = bmp.PixelHeight;
            int[] pixels = GetPixels(bmp);
            int c = ToPixel(color);
            int steps = Math.Max(Math.Abs(x2 - x1), Math.Abs(y2 - y1));
            for (int i = 0; i <= steps; i++)
            {
                int x = steps == 0 ? x1 : x1 + (x2 - x1) * i / steps;
                int y = steps == 0 ? y1 : y1 + (y2 - y1) * i / steps;
                if (x >= 0 && x < w && y >= 0 && y < h) pixels[y * w + x] = c;
            }
            SetPixels(bmp, pixels);
        }

        /// <summary>A new bitmap holding the part of this one inside region (clipped to the bitmap).</summary>
        public static WriteableBitmap Crop(this WriteableBitmap bmp, Rect region)
        {
            int x0 = Math.Max(0, (int)region.X), y0 = Math.Max(0, (int)region.Y);
            int cw = Math.Max(0, Math.Min(bmp.PixelWidth - x0, (int)region.Width));
            int ch = Math.Max(0, Math.Min(bmp.PixelHeight - y0, (int)region.Height));
            var result = new WriteableBitmap(Math.Max(1, cw), Math.Max(1, ch), bmp.DpiX, bmp.DpiY, PixelFormats.Pbgra32, null);
            if (cw == 0 || ch == 0) return result;
            var pixels = new int[cw * ch];
            bmp.CopyPixels(new Int32Rect(x0, y0, cw, ch), pixels, cw * 4, 0);
            SetPixels(result, pixels);
            return result;
        }

        /// <summary>A mirrored copy of this bitmap.</summary>
        public static WriteableBitmap Flip(this WriteableBitmap bmp, FlipMode flipMode)
        {
            int w = bmp.PixelWidth, h = bmp.PixelHeight;
            int[] source = GetPixels(bmp);
            var target = new int[source.Length];
            for (int y = 0; y < h; y++)
                for (int x = 0; x < w; x++)
                    target[y * w + x] = flipMode == FlipMode.Horizontal ? source[(h - 1 - y) * w + x] : source[y * w + (w - 1 - x)];
            var result = new WriteableBitmap(w, h, bmp.DpiX, bmp.DpiY, PixelFormats.Pbgra32, null);
            SetPixels(result, target);
            return result;
        }

        /// <summary>Draws sourceRect of source over destRect of this bitmap (scaled to fit), blending by alpha.</summary>
        public static void Blit(this WriteableBitmap bmp, Rect destRect, WriteableBitmap source, Rect sourceRect)
        {
            int w = bmp.PixelWidth, h = bmp.PixelHeight, sw = source.PixelWidth, sh = source.PixelHeight;
            int[] pixels = GetPixels(bmp);
            int[] src = GetPixels(source);
            int dx0 = (int)destRect.X, dy0 = (int)destRect.Y, dw = (int)destRect.Width, dh = (int)destRect.Height;
            for (int y = 0; y < dh; y++)
            {
                int ty = dy0 + y, syy = (int)(sourceRect.Y + y * sourceRect.Height / dh);
                if (ty < 0 || ty >= h || syy < 0 || syy >= sh) continue;
                for (int x = 0; x < dw; x++)
                {
                    int tx = dx0 + x, sxx = (int)(sourceRect.X + x * sourceRect.Width / dw);
                    if (tx < 0 || tx >= w || sxx < 0 || sxx >= sw) continue;
                    int s = src[syy * sw + sxx], d = pixels[ty * w + tx];
                    int sa = (s >> 24) & 0xFF, inv = 255 - sa;
                    int a = sa + ((d >> 24) & 0xFF) * inv / 255;
                    int r = ((s >> 16) & 0xFF) + ((d >> 16) & 0xFF) * inv / 255;
                    int g = ((s >> 8) & 0xFF) + ((d >> 8) & 0xFF) * inv / 255;
                    int b = (s & 0xFF) + (d & 0xFF) * inv / 255;
                    pixels[ty * w + tx] = (a << 24) | (r << 16) | (g << 8) | b;
                }
            }
            SetPixels(bmp, pixels);
        }
    }
}
