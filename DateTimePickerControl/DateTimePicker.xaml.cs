/*
 * Provides a WPF date-and-time picker that pairs a DatePicker for the day with three text boxes
 * for hour, minute and second, and exposes the combined value as SelectedDateTime and as a
 * formatted string. The three time parts live in int fields behind properties that raise
 * PropertyChanged. Focus handlers record which time box the up/down buttons act on and highlight
 * it pink. An Int32ToStringConverter turns ints to text and parses them back.
 */
using System;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.ComponentModel;
using System.Windows.Data;
using System.Windows.Media;

namespace DateTimePickerControl
{
    /// <summary>
    /// Interaction logic for DateTimePicker.xaml
    /// </summary>
    public partial class DateTimePicker : UserControl, INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;
        public DateTimePicker()
        {
            InitializeComponent();
            // Raised after the date is set so listeners can read the initial string.
            DatePickerObj.SelectedDate = DateTime.Now;
            SendPropertyChanged("SelectedDateTimeString");
            _selectedHour = DateTime.Now.Hour;
            _selectedMinute = DateTime.Now.Minute;
            _selectedSecond = DateTime.Now.Second;
           // The seconds box starts as the button target, so both references point at it.
           _oldTextBox = _currentTextBox = TextBox_Seconds;
            _currentTextBox.Background = Brushes.Pink;
        }

        public DateTime SelectedDateTime
        {
            get
            {
                // Uses the picked day, or now if none is picked, and shifts its time so the fields
                // match the selected parts. For example, 14:30:10 with SelectedHour 9 gives a -5
                // hour offset, so the result is 09:30:10. Out-of-range parts carry over: hour 25
                // gives 01 on the next day.
                var val = (DatePickerObj.SelectedDate) ?? DateTime.Now;
                return val.Add(new System.TimeSpan(SelectedHour - val.Hour, SelectedMinute - val.Minute, SelectedSecond - val.Second));
            }
        }

        public string SelectedDateTimeString
        {
            get
            {
                // Hyphens separate the time parts as well as the date parts.
                return SelectedDateTime.ToString("yyyy-MM-dd HH-mm-ss");
            }
        }

        /// <summary>
        /// Box that the increment and decrement buttons change.
        /// </summary>
        private TextBox _currentTextBox;
        /// <summary>
        /// Equals _currentTextBox after each focus change and is used to clear the previous
        /// highlight.
        /// </summary>
        private TextBox _oldTextBox;

        private void TextBox_Hours_GotFocus(object sender, RoutedEventArgs e)
        {
            _oldTextBox.Background = Brushes.Transparent;
            _oldTextBox = _currentTextBox = TextBox_Hours;
            _currentTextBox.Background = Brushes.Pink;
        }

        private void TextBox_Minutes_GotFocus(object sender, RoutedEventArgs e)
        {
            _oldTextBox.Background = Brushes.Transparent;
            _oldTextBox = _currentTextBox = TextBox_Minutes;
            _currentTextBox.Background = Brushes.Pink;
        }

        private void TextBox_Seconds_GotFocus(object sender, RoutedEventArgs e)
        {
            _oldTextBox.Background = Brushes.Transparent;
            _oldTextBox = _currentTextBox = TextBox_Seconds;
            _currentTextBox.Background = Brushes.Pink;
        }

        private void ComboBox_DropDownClosed(object sender, EventArgs e)
        {
            // Only this handler notifies listeners of the combined value; the hour, minute and
            // second setters raise only their own names.
            SendPropertyChanged("SelectedDateTime");
            SendPropertyChanged("SelectedDateTimeString");
        }
        /// <summary>
        /// Does nothing when no handler is attached.
        /// </summary>
        private void SendPropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
        }
        private int _selectedHour = DateTime.Now.Hour;
        public int SelectedHour
        {
            get
            {
                return _selectedHour;
            }
            set
            {
                _selectedHour = value;
                SendPropertyChanged("SelectedHour");
            }
        }

        private int _selectedMinute = DateTime.Now.Minute;
        public int SelectedMinute
        {
            get
            {
                return _selectedMinute;
            }
            set
            {
                _selectedMinute = value;
                SendPropertyChanged("SelectedMinute");
            }
        }
        private int _selectedSecond = DateTime.Now.Second;
        public int SelectedSecond
        {
            get
            {
                return _selectedSecond;
            }
            set
            {
                _selectedSecond = value;
                SendPropertyChanged("SelectedSecond");
            }
        }

        private void BTN_IncreaseTime_Click(object sender, RoutedEventArgs e)
        {
            int outInt;
            // Text that does not parse is left unchanged. The result is not range-checked, so 59
            // becomes 60.
            if (int.TryParse(_currentTextBox.Text, out outInt))
            {
                outInt++;
                _currentTextBox.Text = outInt.ToString();
            }
        }

        private void BTN_DecrementTime_Click(object sender, RoutedEventArgs e)
        {
            int outInt;
            if (int.TryParse(_currentTextBox.Text, out outInt))
            {
                outInt--;
                _currentTextBox.Text = outInt.ToString();
            }
        }

    }

    
    
    /// <summary>
    /// Converts between ints and their text for binding.
    /// </summary>
    public class Int32ToStringConverter : IValueConverter
    {
        object IValueConverter.Convert(object obj, Type type, object parameter, System.Globalization.CultureInfo culture)
        {
            return obj.ToString();
        }

        object IValueConverter.ConvertBack(object obj, Type type, object parameter, System.Globalization.CultureInfo culture)
        {
            // Throws on text that is not a valid integer.
            return int.Parse(((string)obj));
        }
    }
}
