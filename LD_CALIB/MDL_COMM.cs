/*
 * Sends space-separated hex commands to the PJ device and checks each reply byte against an
 * expected pattern. Module1.pLVMode chooses the link: the serial port taken from formMain, or a
 * TCP client whose client and stream are static fields shared by every call. Each command method
 * builds a byte array, usually ending in a checksum that is the byte sum mod 256, then calls
 * SendCommand_PJ and GetResponce_PJ. ComOpen_PJ must succeed before any command. Failures return
 * false and leave a code and text in Module1.pErrorCode and pErrorCmmt.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;
using System.IO.Ports;
using System.Net.Sockets;
namespace LD_CALIB
{
	internal static class MDL_COMM
	{
		/// <summary>
		/// Bound once, when the class is first used; ComOpen_PJ sets baud, framing and port name on
		/// it before each open.
		/// </summary>
		private static SerialPort PJ_Serial = My.MyProject.Forms.formMain.SerialPort1;
		
		public static string pPJ_Port;
		public static int pPJ_Baud;
		
		public static string pIPAddress;
		public static int pLan_Port;
		public static TcpClient objSck;
		public static NetworkStream objStm;
		
		/// <summary>
		/// cmd_ is hex tokens separated by single spaces, and its last token is either literal hex
		/// or "CKS". The reply length is the token count of ack_, and any "xx" token in ack_
		/// matches any byte. For example, "03 CD 00 00 01 01 CKS" sums to 3+205+1+1 = 210, so the
		/// token becomes "D2".
		/// </summary>
		public static bool sendCmd_PJ(string cmd_, string ack_)
		{
			int jx = 0;
			string[] s0 = null;
			byte[] bx = null;
			double sum = 0;
			short tox = 0;
			
			try
			{
				sum = 0;
				s0 = Strings.Split(cmd_, " ");
				bx = new byte[s0.Length];
				// Stops before the last token, which is the checksum slot and is left out of the
				// sum.
				for (jx = 0; jx <= s0.Length - 2; jx++)
				{
					bx[jx] = Conversions.ToByte("&H" + s0[jx]);
					sum = sum + bx[jx];
				}
				if (Strings.UCase(s0[s0.Length - 1]) == "CKS")
				{
					s0[s0.Length - 1] = Convert.ToByte(Math.Round(sum % 256.0)).ToString("X02");
				}
				bx[s0.Length - 1] = Conversions.ToByte("&H" + s0[s0.Length - 1]);
				
				float tout = 5;
				if (!SendCommand_PJ(ref bx, ref tout))
				{
					return false;
				}
				s0 = Strings.Split(ack_, " ");
				bx = new byte[s0.Length];
				tox = Convert.ToInt16(bx.Length);
				tout = 5;
				if (!GetResponce_PJ(ref tox, ref tout, ref bx))
				{
					return false;
				}
				// Only positions not marked "xx" are compared; one mismatch fails the whole call
				// with code 108.
				for (jx = 0; jx <= s0.Length - 1; jx++)
				{
					if (Strings.UCase(s0[jx]) != "XX")
					{
						if (bx[jx] != Conversions.ToByte("&H" + s0[jx]))
						{
							Module1.pErrorCode = "108";
							Module1.pErrorCmmt = "PJ Ack Data Incorrect!!";
							return false;
						}
					}
				}
				
				return true;
			}
			catch (Exception ex)
			{
				
				Module1.pErrorCode = "112";
				Module1.pErrorCmmt = "sendCmd_PJ Exception:" + ex.Message;
				return false;
			}
		}
		
		/// <summary>
		/// lv_ picks between two command formats. In the lv_ format the reply must echo the on/off
		/// byte. In the other format on_ sends 01 or 02 and the reply check does not depend on it.
		/// </summary>
		public static bool sendCmd_LIGHT_ONOFF(bool on_, bool lv_)
		{
			string s2 = "";
			string s1 = "";
			
			try
			{
				if (lv_)
				{
					s1 = "03 CD 00 00 01 " + (on_ ? "01" : "00") + " CKS";
					s2 = "23 CD xx xx 02 " + (on_ ? "01" : "00") + " 00 xx";
				}
				else
				{
					s1 = "03 2F 00 00 02 12 " + (on_ ? "01" : "02") + " CKS";
					s2 = "23 2F xx xx 02 12 00 xx";
				}
				if (!sendCmd_PJ(s1, s2))
				{
					return false;
				}
				
				return true;
			}
			catch (Exception ex)
			{
				
				Module1.pErrorCode = "114";
				Module1.pErrorCmmt = "sendCmd_LIGHT_ONOFF Exception:" + ex.Message;
				return false;
			}
		}
		
		
		public static bool sendCmd_RSLOG_OFF()
		{
			string s2 = "";
			string s1 = "";
			
			try
			{
				// There is no CKS token, so every byte is sent as written. The reply has no
				// wildcards, so all five bytes must match.
				s1 = "72 73 6C 6F 67 20 6F 66 66 0D 0A";
				s2 = "3C 6F 6B 3E 0A";
				if (!sendCmd_PJ(s1, s2))
				{
					return false;
				}
				
				return true;
			}
			catch (Exception)
			{
				
				// Failures inside sendCmd_PJ have already set the error code; an exception caught
				// here leaves it unchanged.
				return false;
			}
		}
		
		
		public static bool sendCmd_PJ_Revision_Write(int rev_, bool lv_)
		{
			string s2 = "";
			string s1 = "";
			
			try
			{
				if (lv_)
				{
					// rev_ must be 0 to 255. For example, 10 becomes "0A". A value of 256 or more
					// gives three hex digits, which makes the byte conversion in sendCmd_PJ throw,
					// so that call fails with code 112.
					s1 = "01 DC 00 00 0F 00 00 01 00 09 00 A0 A6 00 00 03 EF 00 01 " + rev_.ToString("X02") + " CKS";
					s2 = "21 DC xx xx 02 01 00 xx";
				}
				else
				{
					s1 = "01 DC 00 00 0F 00 00 03 00 09 00 A0 A6 00 00 03 EF 00 01 " + rev_.ToString("X02") + " CKS";
					s2 = "21 DC xx xx 04 01 A1 A6 00 xx";
				}
				
				if (!sendCmd_PJ(s1, s2))
				{
					return false;
				}
				
				return true;
			}
			catch (Exception ex)
			{
				
				Module1.pErrorCode = "113";
				Module1.pErrorCmmt = "sendCmd_PJ_Revision_Write Exception:" + ex.Message;
				return false;
			}
		}
		
		
		/// <summary>
		/// The command is built here, not through sendCmd_PJ, because the color byte replaces the
		/// P1 token. In the reply both P1 positions become wildcards, and their two bytes are read
		/// as a big-endian value.
		/// </summary>
		public static bool sendCmd_PJ_Sensor_Read(Module1.eSensorColor color_, ref int value, bool lv_)
		{
			int jx = 0;
			string[] s0 = null;
			byte[] bx = null;
			string s2 = "";
			string s1 = "";
			double sum = 0;
			
			try
			{
				if (lv_)
				{
					s1 = "01 DC 00 00 0A 00 00 03 00 04 00 80 FF 41 P1 CKS";
					s2 = "21 DC xx xx 04 01 00 P1 P1 xx";
				}
				else
				{
					s1 = "01 DC 00 00 0A 00 00 05 00 04 00 80 FF 41 P1 CKS";
					s2 = "21 DC xx xx 06 01 81 FF 00 P1 P1 xx";
				}
				
				sum = 0;
				s0 = Strings.Split(s1, " ");
				bx = new byte[s0.Length];
				for (jx = 0; jx <= s0.Length - 2; jx++)
				{
					if (s0[jx] == "P1")
					{
						// An enum value outside 0 to 255 makes Convert.ToByte throw, which ends in
						// code 111.
						bx[jx] = Convert.ToByte((int) color_);
					}
					else
					{
						bx[jx] = Conversions.ToByte("&H" + s0[jx]);
					}
					sum = sum + bx[jx];
				}
				// The checksum is appended directly, so the "CKS" token itself is never parsed.
				bx[s0.Length - 1] = Convert.ToByte(Math.Round(sum % 256.0));
				
				float tout = 5;
				if (!SendCommand_PJ(ref bx, ref tout))
				{
					return false;
				}
				
				s0 = Strings.Split(s2.Replace("P1", "xx"), " ");
				bx = new byte[s0.Length];
				Int16 tox = Convert.ToInt16(bx.Length);
				tout = 5;
				
				if (!GetResponce_PJ(ref tox, ref tout, ref bx))
				{
					return false;
				}
				for (jx = 0; jx <= s0.Length - 1; jx++)
				{
					if (Strings.UCase(s0[jx]) != "XX")
					{
						if (bx[jx] != Conversions.ToByte("&H" + s0[jx]))
						{
							Module1.pErrorCode = "108";
							Module1.pErrorCmmt = "PJ Ack Data Incorrect!!";
							return false;
						}
					}
				}
				
				if (lv_)
				{
					// These indices are the P1 positions in the lv_ reply pattern. For example, 01
					// 2C gives 1*256+44 = 300.
					value = bx[7] * 256 + bx[8];
				}
				else
				{
					value = bx[9] * 256 + bx[10];
				}
				
				return true;
			}
			catch (Exception ex)
			{
				
				Module1.pErrorCode = "111";
				Module1.pErrorCmmt = "sendCmd_PJ_Sensor_Read Exception:" + ex.Message;
				return false;
			}
		}
		
		/// <summary>
		/// The reply is the header pattern, then 128 data bytes, then one trailing byte that is not
		/// checked. In lv_ mode the header is 7 bytes, so 136 bytes are read and data sits at
		/// indices 7 to 134.
		/// </summary>
		public static bool sendCmd_PJ_Memory_Read(ref byte[] buf, bool lv_)
		{
			int jx = 0;
			int jy = 0;
			string[] s0 = null;
			byte[] bx = null;
			string s2 = "";
			string s1 = "";
			double sum = 0;
			
			try
			{
				if (lv_)
				{
					s1 = "01 DC 00 00 0E 00 00 83 00 08 00 A0 A7 00 00 00 00 00 80 CKS";
					s2 = "21 DC xx xx xx 01 00";
				}
				else
				{
					s1 = "01 DC 00 00 0E 00 00 85 00 08 00 A0 A7 00 00 00 00 00 80 CKS";
					s2 = "21 DC xx xx xx 01 A1 A7 00";
				}
				
				sum = 0;
				s0 = Strings.Split(s1, " ");
				bx = new byte[s0.Length];
				for (jx = 0; jx <= s0.Length - 2; jx++)
				{
					bx[jx] = Conversions.ToByte("&H" + s0[jx]);
					sum = sum + bx[jx];
				}
				bx[s0.Length - 1] = Convert.ToByte(Math.Round(sum % 256.0));
				
				float tout = 5;
				if (!SendCommand_PJ(ref bx, ref tout))
				{
					return false;
				}
				
				s0 = Strings.Split(s2, " ");
				bx = new byte[128 + s0.Length + 1];
				// buf is replaced before the reply is read, so after a failed read the caller
				// holds 128 zero bytes.
				buf = new byte[128];
				Int16 tox = Convert.ToInt16(bx.Length);
				tout = 5;
				
				if (!GetResponce_PJ(ref tox, ref tout, ref bx))
				{
					return false;
				}
				for (jx = 0; jx <= s0.Length - 1; jx++)
				{
					if (Strings.UCase(s0[jx]) != "XX")
					{
						if (bx[jx] != Conversions.ToByte("&H" + s0[jx]))
						{
							Module1.pErrorCode = "108";
							Module1.pErrorCmmt = "PJ Ack Data Incorrect!!";
							return false;
						}
					}
				}
				for (jy = s0.Length; jy <= 128 + s0.Length - 1; jy++)
				{
					buf[jy - s0.Length] = bx[jy];
				}
				
				return true;
			}
			catch (Exception ex)
			{
				
				Module1.pErrorCode = "110";
				Module1.pErrorCmmt = "sendCmd_PJ_Memory_Read Exception:" + ex.Message;
				return false;
			}
		}
		
		
		/// <summary>
		/// Only the first 128 bytes of buf are sent. A shorter buf throws IndexOutOfRangeException,
		/// which is caught as code 106. The frame is 19 header bytes, 128 data bytes and a
		/// checksum, 148 bytes in all.
		/// </summary>
		public static bool sendCmd_PJ_Memory_Write(byte[] buf, bool lv_)
		{
			int jx = 0;
			int jy = 0;
			string[] s0 = null;
			byte[] bx = null;
			string s2 = "";
			string s1 = "";
			double sum = 0;
			
			try
			{
				if (lv_)
				{
					s1 = "01 DC 00 00 8E 00 00 01 00 88 00 A0 A6 00 00 00 00 00 80";
					s2 = "21 DC xx xx 02 01 00 xx";
				}
				else
				{
					s1 = "01 DC 00 00 8E 00 00 03 00 88 00 A0 A6 00 00 00 00 00 80";
					s2 = "21 DC xx xx 04 01 A1 A6 00 xx";
				}
				
				sum = 0;
				s0 = Strings.Split(s1, " ");
				bx = new byte[s0.Length + 128 + 1];
				// Unlike the other builders, this covers every header token, because the header
				// carries no CKS slot.
				for (jx = 0; jx <= s0.Length - 1; jx++)
				{
					bx[jx] = Conversions.ToByte("&H" + s0[jx]);
					sum = sum + bx[jx];
				}
				// Stops at bx.Length - 2 so the last byte stays free for the checksum over header
				// and data.
				for (jy = s0.Length; jy <= bx.Length - 2; jy++)
				{
					bx[jy] = buf[jy - s0.Length];
					sum = sum + bx[jy];
				}
				bx[bx.Length - 1] = Convert.ToByte(Math.Round(sum % 256.0));
				
				float tout = 5;
				if (!SendCommand_PJ(ref bx, ref tout))
				{
					return false;
				}
				
				s0 = Strings.Split(s2, " ");
				bx = new byte[s0.Length];
				Int16 tox = Convert.ToInt16(bx.Length);
				tout = 5;
				if (!GetResponce_PJ(ref tox, ref tout, ref bx))
				{
					return false;
				}
				for (jx = 0; jx <= s0.Length - 1; jx++)
				{
					if (Strings.UCase(s0[jx]) != "XX")
					{
						if (bx[jx] != Conversions.ToByte("&H" + s0[jx]))
						{
							Module1.pErrorCode = "108";
							Module1.pErrorCmmt = "PJ Ack Data Incorrect!!";
							return false;
						}
					}
				}
				
				return true;
			}
			catch (Exception ex)
			{
				
				Module1.pErrorCode = "106";
				Module1.pErrorCmmt = "sendCmd_PJ_Memory_Write Exception:" + ex.Message;
				return false;
			}
		}
		
		public static bool ComOpen_PJ()
		{
			try
			{
				if (Module1.pLVMode)
				{ // RS232 Mode
					// The port is closed first because SerialPort does not allow PortName to be
					// changed while it is open.
					if (PJ_Serial.IsOpen)
					{
						PJ_Serial.Close();
					}
					PJ_Serial.BaudRate = pPJ_Baud;
					PJ_Serial.Parity = Parity.None;
					PJ_Serial.DataBits = 8;
					PJ_Serial.StopBits = StopBits.One;
					PJ_Serial.PortName = pPJ_Port;
					
					PJ_Serial.Open();
				}
				else
				{ // LAN mode		
					// A link opened again without a close: the earlier client is closed first.
					ComClose_PJ();
					objSck = new TcpClient();
					objSck.Connect(pIPAddress, pLan_Port);
					objStm = objSck.GetStream();
				}
				
				return true;
			}
			catch (Exception)
			{
				
				// A failed open is closed here; the callers close only an opened link.
				ComClose_PJ();
				Module1.pErrorCode = "100";
				Module1.pErrorCmmt = "PJ " + (Module1.pLVMode ? "Comm" : "Socket") + " Open Error!!";
				return false;
			}
		}
		
		/// <summary>
		/// Which link is closed depends on pLVMode at the time of the call. On the socket path, a
		/// null objSck before any connect throws an exception that the empty catch absorbs.
		/// </summary>
		public static void ComClose_PJ()
		{
			if (Module1.pLVMode)
			{
				if (PJ_Serial.IsOpen)
				{
					PJ_Serial.Close();
				}
			}
			else
			{
				try
				{
					if (objStm != null)
					{
						objStm.Close();
					}
					objSck.Close();
				}
				catch (Exception)
				{
				}
			}
		}
		
		private static bool SendCommand_PJ(ref byte[] buf, ref float tout)
		{
			try
			{
				if (Module1.pLVMode)
				{ // RS232 Mode
					float tgtTm = 0;
					// Bytes already waiting are read and discarded, so leftovers from an earlier
					// exchange are not taken as the next reply.
					int len = PJ_Serial.BytesToRead;
					if (len > 0)
					{
						byte[] dv = new byte[len + 1];
						PJ_Serial.Read(dv, 0, len);
					}
					
					// DateAndTime.Timer counts seconds since midnight; the check at the top of the
					// loop resets the start when the count wraps.
					tgtTm = (float) DateAndTime.Timer;
					
					PJ_Serial.Write(buf, 0, buf.Length);
					
					do
					{ // Write data timeout loop
						if (DateAndTime.Timer < tgtTm)
						{
							tgtTm = (float) DateAndTime.Timer;
						}
						else if (DateAndTime.Timer > tgtTm + tout)
						{
							Module1.pErrorCode = "101";
							Module1.pErrorCmmt = "PJ Send TimeOut!!";
							return false;
						}
						// Keeps the window message loop running while polling; the loop ends when
						// the output buffer drains or after tout seconds.
						Application.DoEvents();
					} while (!(PJ_Serial.BytesToWrite == 0)); // Write data timeout loop End
				}
				else
				{ // LAN mode		
					// The timeout is in milliseconds and doubles the serial value: a tout of 5
					// gives 10000 ms.
					objStm.WriteTimeout = Convert.ToInt32(Math.Round(tout * 2000.0));
					objStm.Write(buf, 0, buf.Length);
					
				}
				
				return true;
			}
			catch (Exception ex)
			{
				
				Module1.pErrorCode = "104";
				Module1.pErrorCmmt = "SendCommand_PJ Exception:" + ex.Message;
				return false;
			}
		}
		
		/// <summary>
		/// ilen bytes are needed in full. Serial mode waits up to tout seconds, and LAN mode waits
		/// up to tout*2 seconds. Both set code 102 when nothing arrived and 103 when only part
		/// arrived.
		/// </summary>
		private static bool GetResponce_PJ(ref Int16 ilen, ref float tout, ref byte[] Rcvbuf)
		{
			Int16 ax = 0;
			
			try
			{
				Rcvbuf = new byte[ilen];
				if (Module1.pLVMode)
				{ // RS232 Mode
					float tgtTm = (float) DateAndTime.Timer;
					
					
					do
					{ // Receive data
						if (DateAndTime.Timer < tgtTm)
						{
							tgtTm = (float) DateAndTime.Timer;
						}
						else if (DateAndTime.Timer > tgtTm + tout)
						{
							ax = Convert.ToInt16(PJ_Serial.BytesToRead);
							if (ax == 0)
							{
								Module1.pErrorCode = "102";
								Module1.pErrorCmmt = "PJ No Response!!";
								return false;
							}
							Module1.pErrorCode = "103";
							Module1.pErrorCmmt = "PJ Receive TimeOut";
							return false;
						}
						Application.DoEvents();
					} while (!(PJ_Serial.BytesToRead >= ilen));
					
					// Reads exactly ilen bytes; any extra bytes stay buffered until the next
					// SendCommand_PJ discards them.
					PJ_Serial.Read(Rcvbuf, 0, ilen);
					return true;
				} // Receive data timeout loop End
				// LAN mode
				DateTime st = DateTime.Now;
				
				do
				{
					if ((objSck.Available >= ilen))
					{
						objStm.Read(Rcvbuf, 0, ilen);
						return true;
					}
					Application.DoEvents();
				} while (!((DateTime.Now.Subtract(st).TotalSeconds >= tout * 2)));
				if (objSck.Available == 0)
				{
					Module1.pErrorCode = "102";
					Module1.pErrorCmmt = "PJ No Response!!";
				}
				else
				{
					// On a partial reply, whatever has arrived is read into Rcvbuf before the call
					// fails with code 103.
					objStm.Read(Rcvbuf, 0, objSck.Available);
					Module1.pErrorCode = "103";
					Module1.pErrorCmmt = "PJ Receive TimeOut";
				}
				return false;
			}
			catch (Exception ex)
			{
				
				Module1.pErrorCode = "105";
				Module1.pErrorCmmt = "GetResponce_PJ Exception:" + ex.Message;
				return false;
			}
		}
	}
}
