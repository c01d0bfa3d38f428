/*
 * Holds one push message's type, device token, user id and payload, stamped with the UTC time the
 * object was built. The JObject constructor reads the "type", "userid", "devtoken" and "data" keys
 * through ReturnValue.
 */
using Newtonsoft.Json.Linq;
using System;

namespace EvdaVia
{
	public class PUSHMessage
	{
		public string MsgType { get; set; }

		public string DeviceToken { get; set; }

		public string UserID { get; set; }

		public string MsgData { get; set; }

		/// <summary>
		/// Get-only, so it can be assigned only in a constructor.
		/// </summary>
		public DateTime ReceivedAt { get; }

		public PUSHMessage()
		{
			MsgType = string.Empty;
			UserID = string.Empty;
			DeviceToken = string.Empty;
			MsgData = string.Empty;
			ReceivedAt = DateTime.UtcNow;
		}

		public PUSHMessage(JObject values)
		{
			MsgType = this.ReturnValue(values, "type");
			UserID = this.ReturnValue(values, "userid");
			DeviceToken = this.ReturnValue(values, "devtoken");
			MsgData = this.ReturnValue(values, "data");
			ReceivedAt = DateTime.UtcNow;
		}

		private string ReturnValue(JObject values, string valueName)
		{
			string sValue = string.Empty;
			try
			{
				// A missing key yields null here rather than empty; only a lookup that throws
				// leaves the empty default.
				sValue = values.Value<string>(valueName);
			}
			catch (Exception)
			{
			}
			return sValue;
		}
	}
}
