// Stand-in for the cron schedule editor control library (GaldeLio.CrontabBuilder6), which the
// source tree does not hold. A plain WPF control that edits a Quartz cron expression (seconds,
// minutes, hours, day of month, month, day of week), the form the task scheduler runs: every N
// minutes, every N hours, daily, on chosen weekdays or monthly at a time, or a custom expression.
// CrontabString holds the expression the settings make, or "" while they do not make a valid one.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;

namespace GaldeLio.CrontabBuilder6
{
    public class CrontabEditorControl : UserControl
    {
        private enum Frequency { Minutes, Hours, Daily, Weekly, Monthly, Custom }

        private static readonly string[] DayNames = { "MON", "TUE", "WED", "THU", "FRI", "SAT", "SUN" };

        public static readonly DependencyProperty CrontabStringProperty = DependencyProperty.Register(
            nameof(CrontabString), typeof(string), typeof(CrontabEditorControl),
            new FrameworkPropertyMetadata("", FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, OnCrontabStringChanged));

        private readonly ComboBox _frequencyBox = new ComboBox { MinWidth = 160 };
        private readonly TextBox _intervalBox = new TextBox { MinWidth = 50 };
        private readonly TextBox _minuteBox = new TextBox { MinWidth = 50 };
        private readonly TextBox _timeBox = new TextBox { MinWidth = 60 };
        private readonly TextBox _dayOfMonthBox = new TextBox { MinWidth = 50 };
        private readonly CheckBox[] _dayBoxes = new CheckBox[7];
        private readonly TextBox _expressionBox = new TextBox { MinWidth = 220 };
        private readonly TextBlock _statusText = new TextBlock { Margin = new Thickness(0, 8, 0, 0), TextWrapping = TextWrapping.Wrap };
        private readonly StackPanel _intervalRow;
        private readonly StackPanel _minuteRow;
        private readonly StackPanel _timeRow;
        private readonly StackPanel _daysRow;
        private readonly StackPanel _dayOfMonthRow;
        private bool _updating;

        public CrontabEditorControl()
        {
            _frequencyBox.ItemsSource = new[] { "Every N minutes", "Every N hours", "Daily", "On days of the week", "Monthly", "Custom expression" };

            var panel = new StackPanel { Margin = new Thickness(8) };
            panel.Children.Add(Row("Repeat:", _frequencyBox));
            _intervalRow = Row("Every:", _intervalBox);
            _minuteRow = Row("At minute:", _minuteBox);
            _timeRow = Row("At time (HH:mm):", _timeBox);
            var days = new WrapPanel();
            for (int i = 0; i < 7; i++)
            {
                _dayBoxes[i] = new CheckBox { Content = CultureInfo.CurrentCulture.DateTimeFormat.GetAbbreviatedDayName((DayOfWeek)((i + 1) % 7)), Margin = new Thickness(0, 0, 8, 0) };
                _dayBoxes[i].Checked += (s, e) => OnSettingsChanged();
                _dayBoxes[i].Unchecked += (s, e) => OnSettingsChanged();
                days.Children.Add(_dayBoxes[i]);
            }
            _daysRow = Row("On:", days);
            _dayOfMonthRow = Row("On day of month:", _dayOfMonthBox);
            panel.Children.Add(_intervalRow);
            panel.Children.Add(_minuteRow);
            panel.Children.Add(_timeRow);
            panel.Children.Add(_daysRow);
            panel.Children.Add(_dayOfMonthRow);
            panel.Children.Add(Row("Expression:", _expressionBox));
            panel.Children.Add(_statusText);
            Content = panel;

            _frequencyBox.SelectionChanged += (s, e) => OnSettingsChanged();
            foreach (var box in new[] { _intervalBox, _minuteBox, _timeBox, _dayOfMonthBox })
                box.TextChanged += (s, e) => OnSettingsChanged();
            _expressionBox.TextChanged += (s, e) => OnExpressionTyped();

            ShowExpression(CrontabString);
        }

        /// <summary>The Quartz cron expression the control's settings make; "" while they make no valid one.</summary>
        public string CrontabString
        {
            get => (string)GetValue(CrontabStringProperty);
            set => SetValue(CrontabStringProperty, value);
        }

        private static StackPanel Row(string caption, UIElement editor)
        {
            var row = new StackPanel { Orientation = Orientation.Horizontal, Margin = new Thickness(0, 0, 0, 6) };
            row.Children.Add(new TextBlock { Text = caption, MinWidth = 120, VerticalAlignment = VerticalAlignment.Center });
            row.Children.Add(editor);
            return row;
        }

        private static void OnCrontabStringChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var control = (CrontabEditorControl)d;
            if (!control._updating) control.ShowExpression((string)e.NewValue);
        }

        /// <summary>Sets the editors from an expression: a known form fills its settings, any other is custom.</summary>
        private void ShowExpression(string expression)
        {
            var text = Regex.Replace((expression ?? "").Trim(), @"\s+", " ");
            _updating = true;
            try
            {
                _intervalBox.Text = "1";
                _minuteBox.Text = "0";
                _timeBox.Text = "00:00";
                _dayOfMonthBox.Text = "1";
                foreach (var box in _dayBoxes) box.IsChecked = false;

                Match m;
                if (text.Length == 0)
                {
                    _frequencyBox.SelectedIndex = (int)Frequency.Daily;
                }
                else if ((m = Regex.Match(text, @"^0 (?:0|\*)/(\d+) \* \* \* \?$")).Success)
                {
                    _frequencyBox.SelectedIndex = (int)Frequency.Minutes;
                    _intervalBox.Text = m.Groups[1].Value;
                }
                else if ((m = Regex.Match(text, @"^0 (\d+) (?:0|\*)/(\d+) \* \* \?$")).Success)
                {
                    _frequencyBox.SelectedIndex = (int)Frequency.Hours;
                    _minuteBox.Text = m.Groups[1].Value;
                    _intervalBox.Text = m.Groups[2].Value;
                }
                else if ((m = Regex.Match(text, @"^0 (\d+) (\d+) \* \* \?$")).Success)
                {
                    _frequencyBox.SelectedIndex = (int)Frequency.Daily;
                    _timeBox.Text = FormatTime(m.Groups[2].Value, m.Groups[1].Value);
                }
                else if ((m = Regex.Match(text, @"^0 (\d+) (\d+) \? \* ([A-Za-z]{3}(?:,[A-Za-z]{3})*)$")).Success
                         && m.Groups[3].Value.Split(',').All(n => Array.IndexOf(DayNames, n.ToUpperInvariant()) >= 0))
                {
                    _frequencyBox.SelectedIndex = (int)Frequency.Weekly;
                    _timeBox.Text = FormatTime(m.Groups[2].Value, m.Groups[1].Value);
                    foreach (var name in m.Groups[3].Value.Split(','))
                        _dayBoxes[Array.IndexOf(DayNames, name.ToUpperInvariant())].IsChecked = true;
                }
                else if ((m = Regex.Match(text, @"^0 (\d+) (\d+) (\d+) \* \?$")).Success)
                {
                    _frequencyBox.SelectedIndex = (int)Frequency.Monthly;
                    _timeBox.Text = FormatTime(m.Groups[2].Value, m.Groups[1].Value);
                    _dayOfMonthBox.Text = m.Groups[3].Value;
                }
                else
                {
                    _frequencyBox.SelectedIndex = (int)Frequency.Custom;
                }
                _expressionBox.Text = text;
            }
            finally
            {
                _updating = false;
            }
            OnSettingsChanged();
        }

        private static string FormatTime(string hours, string minutes)
            => int.Parse(hours, CultureInfo.InvariantCulture).ToString("00") + ":" + int.Parse(minutes, CultureInfo.InvariantCulture).ToString("00");

        private Frequency SelectedFrequency => _frequencyBox.SelectedIndex < 0 ? Frequency.Daily : (Frequency)_frequencyBox.SelectedIndex;

        private void OnSettingsChanged()
        {
            if (_updating) return;
            var frequency = SelectedFrequency;
            _intervalRow.Visibility = frequency == Frequency.Minutes || frequency == Frequency.Hours ? Visibility.Visible : Visibility.Collapsed;
            _minuteRow.Visibility = frequency == Frequency.Hours ? Visibility.Visible : Visibility.Collapsed;
            _timeRow.Visibility = frequency == Frequency.Daily || frequency == Frequency.Weekly || frequency == Frequency.Monthly ? Visibility.Visible : Visibility.Collapsed;
            _daysRow.Visibility = frequency == Frequency.Weekly ? Visibility.Visible : Visibility.Collapsed;
            _dayOfMonthRow.Visibility = frequency == Frequency.Monthly ? Visibility.Visible : Visibility.Collapsed;
            _expressionBox.IsReadOnly = frequency != Frequency.Custom;

            string expression = frequency == Frequency.Custom ? _expressionBox.Text.Trim() : BuildExpression(frequency);
            if (frequency != Frequency.Custom)
            {
                _updating = true;
                try { _expressionBox.Text = expression ?? ""; }
                finally { _updating = false; }
            }
            Publish(expression);
        }

        private void OnExpressionTyped()
        {
            if (_updating || SelectedFrequency != Frequency.Custom) return;
            Publish(_expressionBox.Text.Trim());
        }

        /// <summary>The expression for the settings, or Nothing when a setting is out of range.</summary>
        private string BuildExpression(Frequency frequency)
        {
            int interval, minute, hour, day;
            switch (frequency)
            {
                case Frequency.Minutes:
                    return TryNumber(_intervalBox.Text, 1, 59, out interval) ? $"0 0/{interval} * * * ?" : null;
                case Frequency.Hours:
                    return TryNumber(_intervalBox.Text, 1, 23, out interval) && TryNumber(_minuteBox.Text, 0, 59, out minute)
                        ? $"0 {minute} 0/{interval} * * ?" : null;
                case Frequency.Daily:
                    return TryTime(_timeBox.Text, out hour, out minute) ? $"0 {minute} {hour} * * ?" : null;
                case Frequency.Weekly:
                    var days = Enumerable.Range(0, 7).Where(i => _dayBoxes[i].IsChecked == true).Select(i => DayNames[i]).ToList();
                    return days.Count > 0 && TryTime(_timeBox.Text, out hour, out minute)
                        ? $"0 {minute} {hour} ? * {string.Join(",", days)}" : null;
                case Frequency.Monthly:
                    return TryNumber(_dayOfMonthBox.Text, 1, 31, out day) && TryTime(_timeBox.Text, out hour, out minute)
                        ? $"0 {minute} {hour} {day} * ?" : null;
                default:
                    return null;
            }
        }

        private static bool TryNumber(string text, int min, int max, out int value)
            => int.TryParse((text ?? "").Trim(), NumberStyles.None, CultureInfo.InvariantCulture, out value) && value >= min && value <= max;

        private static bool TryTime(string text, out int hour, out int minute)
        {
            hour = 0;
            minute = 0;
            var parts = (text ?? "").Trim().Split(':');
            return parts.Length == 2 && TryNumber(parts[0], 0, 23, out hour) && TryNumber(parts[1], 0, 59, out minute);
        }

        /// <summary>Sets CrontabString to a valid expression, or to "" and says why not.</summary>
        private void Publish(string expression)
        {
            bool valid = !string.IsNullOrWhiteSpace(expression) && Quartz.CronExpression.IsValidExpression(expression);
            _statusText.Text = valid ? "" : "The schedule is not valid.";
            _updating = true;
            try { SetCurrentValue(CrontabStringProperty, valid ? expression : ""); }
            finally { _updating = false; }
        }
    }
}
