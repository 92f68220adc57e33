using System;
using System.Windows.Forms;


namespace C1.Web.Editor
{
	/// <summary>
	/// Contains the data for the <see cref="C1SpellChecker.BadWordFound"/> event.
	/// </summary>
	public class BadWordEventArgs : EventArgs
	{
		private Form _dialog;
		private Control _control;
		private CharRange _error;
		private CharRangeList _errors;
		private bool _cancel;

		/// <summary>
		/// Initializes a new instance of the <see cref="BadWordEventArgs"/> class.
		/// </summary>
		/// <param name="dialog">The dialog in which the event is taking place.</param>
		/// <param name="control">The control containing the error.</param>
		/// <param name="error">The <see cref="CharRange"/> that is an error.</param>
		/// <param name="errors">The entire <see cref="CharRangeList"/> you can customize.</param>
		public BadWordEventArgs(Form dialog, Control control, CharRange error, CharRangeList errors)
		{
			// The dialog can be null when the check does not run in a dialog; handlers have to
			// test for it.
			_dialog = dialog;
			_control = control;
			_error = error;
			_errors = errors;
		}

		/// <summary>
		/// Gets the <see cref="Form"/> in which the event is taking place.
		/// </summary>
		/// <remarks>
		/// This may be <see langword="null"/> if the check is not being done in a dialog. 
		/// Just check for <see langword="null"/> and only display with the dialog and
		/// update the Text property if it is not <see langword="null"/>.
		/// </remarks>
		public Form Dialog
		{
			get { return _dialog; }
		}

		/// <summary>
		/// Gets the <see cref="Control"/> containing the detected error.
		/// </summary>
		public Control Control
		{
			get { return _control; }
		}

		/// <summary>
		/// Gets the bad word that is the cause of the event.
		/// </summary>
		public CharRange BadWord
		{
			get { return _error; }
		}

		/// <summary>
		/// Gets the list of <see cref="CharRange"/> objects from this spell check, to which you can add or remove items.
		/// </summary>
		public CharRangeList BadWordList
		{
			get { return _errors; }
		}

		/// <summary>
		/// Provides the ability to cancel check flow.
		/// </summary>
		public bool Cancel
		{
			get { return _cancel; }
			set { _cancel = value; }
		}
	}

	/// <summary>
	/// Contains the data for the <see cref="C1SpellChecker.AutoReplace"/> event.
	/// </summary>
	public class AutoReplaceEventArgs : EventArgs
	{
		private Control _control;
		private string _found;
		private string _replace;
		private int _index;
		private bool _cancel;

		/// <summary>
		/// Initializes a new instance of the <see cref="AutoReplaceEventArgs"/> class.
		/// </summary>
		/// <param name="control">The control containing the text.</param>
		/// <param name="found">The string that is about to be replaced.</param>
		/// <param name="replace">The replacement string.</param>
		/// <param name="index">The position of the found string.</param>
		public AutoReplaceEventArgs(Control control, string found, string replace, int index)
		{
			// Replace starts as the replacement given here; handlers can change it or set Cancel.
			_control = control;
			_found = found;
			_replace = replace;
			_index = index;
		}

		/// <summary>
		/// Gets the control containing the text that is about to be replaced.
		/// </summary>
		public Control Control
		{
			get { return _control; }
		}

		/// <summary>
		/// Gets the string that is about to be replaced.
		/// </summary>
		public string Found
		{
			get { return _found; }
		}

		/// <summary>
		/// Gets or sets a string to which to replace the text in Found.
		/// </summary>
		/// <remarks>
		/// This is initially set to the word in the Value
		/// field of the <see cref="C1SpellChecker.AutoReplaceList"/> property. 
		/// <para>You can change this to a different string to override the default replacement behavior.</para>
		/// </remarks>
		public string Replace
		{
			get { return _replace; }
			set { _replace = value; }
		}

		/// <summary>
		/// Provides the ability to cancel check flow.
		/// </summary>
		public bool Cancel
		{
			get { return _cancel; }
			set { _cancel = value; }
		}
	}
}
