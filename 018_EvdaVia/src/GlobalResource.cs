/*
 * Defines a holder that pairs a time zone's Olson and Windows names, with the Android name left
 * empty unless set afterwards. It also provides a helper that flattens an exception and its
 * immediate inner exception into one readable text block. Each message, source and stack trace is
 * added only when non-empty, under labelled headings separated by new lines.
 */
using System;
using System.Collections.Generic;

namespace EvdaVia
{
	public class TimeZoneInfo
	{
        public string OlsonName { get; set; } = string.Empty;
        public string WindowsName { get; set; } = string.Empty;
        public string AndroidName { get; set; } = string.Empty;
        /// <summary>
        /// AndroidName is not set here, so it stays an empty string.
        /// </summary>
        public TimeZoneInfo(string pOlson, string pWindows)
        {
            OlsonName = pOlson;
            WindowsName = pWindows;
        }
	}

	public class Globals
	{
		/// <summary>
		///     This routine receives an exception object and returns an Exception Message with all of the exception's properties
		/// </summary>
		/// <param name="ex">exception</param>
		/// <returns>string</returns>
		static public string ReturnExceptionFullMessage(Exception ex)
		{
			string sExceptionMessage = "";
			try
			{
				// The heading is always present, even when the message, source and stack trace are
				// all empty.
				sExceptionMessage = "Error Message:";
				// With a null ex this line throws, the catch absorbs it, and the method returns
				// only the heading.
				if (!string.IsNullOrEmpty(ex.Message))
					sExceptionMessage += Environment.NewLine + ex.Message;
				if (!string.IsNullOrEmpty(ex.Source))
					sExceptionMessage += Environment.NewLine + "Source:" + Environment.NewLine + ex.Source;
				if (!string.IsNullOrEmpty(ex.StackTrace))
					sExceptionMessage += Environment.NewLine + "Stack Trace:" + Environment.NewLine + ex.StackTrace;

				// Only the first level of inner exception is included; deeper nesting is not
				// walked.
				if (ex.InnerException != null)
				{
					// A blank line plus an upper-case heading separates the inner exception's
					// details from the outer ones.
					sExceptionMessage += Environment.NewLine + Environment.NewLine + "INNER EXCEPTION:";
					if (!string.IsNullOrEmpty(ex.InnerException.Message))
						sExceptionMessage += Environment.NewLine + ex.InnerException.Message;
					if (!string.IsNullOrEmpty(ex.InnerException.Source))
						sExceptionMessage += Environment.NewLine + "Source:" + Environment.NewLine + ex.InnerException.Source;
					if (!string.IsNullOrEmpty(ex.InnerException.StackTrace))
						sExceptionMessage += Environment.NewLine + "Stack Trace:" + Environment.NewLine + ex.InnerException.StackTrace;
				}

			}
			catch (Exception e)
			{
				string sNewExceptMessage = "";

				if (!string.IsNullOrEmpty(e.Message))
					sNewExceptMessage += e.Message;
				if (!string.IsNullOrEmpty(e.Source))
					sNewExceptMessage += Environment.NewLine + "Source:" + Environment.NewLine + e.Source;
				if (!string.IsNullOrEmpty(e.StackTrace))
					sNewExceptMessage += Environment.NewLine + "Stack Trace:" + Environment.NewLine + e.StackTrace;

			}
			return sExceptionMessage;
		}
	}
}
