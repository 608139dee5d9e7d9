// Stands in for HtmlRenderer.WPF's HtmlPanel, which the package registry does not serve. An HTML
// renderer is out of reach here: this panel shows the HTML's text, with its line breaks and links,
// in a scrolling document; a clicked link raises LinkClicked and, unless handled, opens in the browser.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Net;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using TheArtOfDev.HtmlRenderer.Core.Entities;

namespace TheArtOfDev.HtmlRenderer.Core.Entities
{
    public sealed class HtmlLinkClickedEventArgs : EventArgs
    {
        public HtmlLinkClickedEventArgs(string link, Dictionary<string, string> attributes)
        {
            Link = link;
            Attributes = attributes;
        }

        public string Link { get; }
        public Dictionary<string, string> Attributes { get; }
        public bool Handled { get; set; }
    }
}

namespace TheArtOfDev.HtmlRenderer.WPF
{
    public class RoutedEventArgs<T> : RoutedEventArgs where T : class
    {
        public RoutedEventArgs(RoutedEvent routedEvent, object source, T data) : base(routedEvent, source)
        {
            Data = data;
        }

        public T Data { get; }
    }

    public delegate void RoutedEventHandler<T>(object sender, RoutedEventArgs<T> args) where T : class;

    public class HtmlPanel : ContentControl
    {
        private static readonly Regex Token = new Regex(@"<a\s[^>]*href\s*=\s*[""']([^""']*)[""'][^>]*>(.*?)</a>|<br\s*/?>|</p>|</div>|</li>|</tr>|<[^>]+>|[^<]+", RegexOptions.IgnoreCase | RegexOptions.Singleline);

        public static readonly DependencyProperty TextProperty = DependencyProperty.Register(
            nameof(Text), typeof(string), typeof(HtmlPanel), new PropertyMetadata(null, (d, e) => ((HtmlPanel)d).Render((string)e.NewValue)));
        public static readonly RoutedEvent LinkClickedEvent = EventManager.RegisterRoutedEvent(
            "LinkClicked", RoutingStrategy.Bubble, typeof(RoutedEventHandler<HtmlLinkClickedEventArgs>), typeof(HtmlPanel));

        public string Text { get => (string)GetValue(TextProperty); set => SetValue(TextProperty, value); }

        public event RoutedEventHandler<HtmlLinkClickedEventArgs> LinkClicked
        {
            add { AddHandler(LinkClickedEvent, value); }
            remove { RemoveHandler(LinkClickedEvent, value); }
        }

        private void Render(string html)
        {
            var paragraph = new Paragraph();
            foreach (Match match in Token.Matches(html ?? string.Empty))
            {
                var token = match.Value;
                if (match.Groups[1].Success)
                {
                    var link = WebUtility.HtmlDecode(match.Groups[1].Value);
                    var hyperlink = new Hyperlink(new Run(WebUtility.HtmlDecode(Regex.Replace(match.Groups[2].Value, "<[^>]+>", string.Empty))));
                    hyperlink.Click += (s, e) => OnLinkClicked(link);
                    paragraph.Inlines.Add(hyperlink);
                }
                else if (Regex.IsMatch(token, @"^<(br|/p|/div|/li|/tr)", RegexOptions.IgnoreCase))
                    paragraph.Inlines.Add(new LineBreak());
                else if (!token.StartsWith("<"))
                    paragraph.Inlines.Add(new Run(WebUtility.HtmlDecode(Regex.Replace(token, @"\s+", " "))));
            }
            Content = new FlowDocumentScrollViewer { Document = new FlowDocument(paragraph) { PagePadding = new Thickness(2) }, VerticalScrollBarVisibility = ScrollBarVisibility.Auto };
        }

        private void OnLinkClicked(string link)
        {
            var data = new HtmlLinkClickedEventArgs(link, new Dictionary<string, string> { { "href", link } });
            var args = new RoutedEventArgs<HtmlLinkClickedEventArgs>(LinkClickedEvent, this, data);
            RaiseEvent(args);
            if (!args.Handled && !data.Handled && Uri.TryCreate(link, UriKind.Absolute, out var uri))
                Process.Start(new ProcessStartInfo(uri.AbsoluteUri) { UseShellExecute = true });
        }
    }
}
