using System;

using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Runtime.InteropServices;

using System.Threading;
using Microsoft.Win32.SafeHandles;

namespace DaldeTia.Com
{
	#region \Usb\DrvMiUsb.cs: code source de Drv Mi Usb.

	/// <summary>
	/// Driver for the two HID adapter types. A handle from Open holds the adapter type in its upper
	/// bits and the pipe slot plus one in its low 16 bits. Dialogue and Close recover the slot with
	/// (hCom &amp; 0xFFFF) - 1.
	/// </summary>
	internal class DrvMiUsb 
	{
		const int STX = 0x02;
		const int ETX = 0x03;
		const int ACK = 0x06;
		const int NAK = 0x15;
		const int XOFF = 0x13;
		const int XON = 0x1A;
		const int XERR = 0x17;
		const int CR = 0x0d;
		const int LF = 0x0a;
		const int BLANC = 0x20;
		const int PROMPT = 0x3E;
		const int DEUXPOINTS = 0x3A;
		const int EXCLAMATION = 0x21;
		const int INTERROGATION = 0x3f;

		const int PROTOCOLE_XON = 0;
		const int PROTOCOLE_CONSOLE = 1;

		const int N_INTERFACE_SILABS = 0;
		/// <summary>
		/// Added to the slot number to form the handle, so a handle of this type is 0x01000000 plus
		/// slot plus one. For example, slot 2 gives 0x01000003.
		/// </summary>
		const int N_INTERFACE_KYNETIS = 0x01000000;

		private static int NextInstanceID;
		private static Int64 ClassInstanceCount;
		public readonly int InstanceID;

		const int HID_REPORT_BUFFER_SIZE = 64;

		System.Collections.ArrayList listPaths = new System.Collections.ArrayList();
		List<pipeClass> listPipes = new List<pipeClass> ();

		Hid.HIDD_ATTRIBUTES HIDATTRIBUTES;

		public DrvMiUsb()
		{
			InstanceID = NextInstanceID++;
			Interlocked.Increment(ref ClassInstanceCount);
		}

		/// <summary>
		/// Closes every handle still held when the instance is collected.
		/// </summary>
		~DrvMiUsb()
		{
			CloseAll();
			Interlocked.Decrement(ref ClassInstanceCount);
		}

		public static long InstanceCount
		{
			get 
			{
				return ClassInstanceCount;
			}
		}

		public string version
		{
			get
			{
				return  "Classe DrvMiUsb version 1.0.0.0  13.10.2011";
			}
		}

		/// <summary>
		/// Rescans on every read. Any exception during the scan yields an empty array instead of
		/// propagating.
		/// </summary>
		public string[] availabledPorts
		{
			get 
			{
				System.Guid hidGuid = System.Guid.Empty;
				try
				{
					Hid.HidD_GetHidGuid (ref hidGuid);
					FindDevices (ref hidGuid);
				}
				catch
				{
					return new string[0];
				}

				return (string[]) (listPaths.ToArray (typeof (string)));
			}
		}

		/// <summary>
		/// Returns the handle, which is always above zero, on success. Returns -1 if the device
		/// can't be opened, isn't one of the two known adapters, or refuses the buffer or feature
		/// settings. A baud rate that doesn't parse keeps 38400.
		/// </summary>
		public int Open(string path, string baudrate, string protocole, string prefixe)
		{
			// 0 = Ok
			// <0 = Erreur Open
			// Remarque: l'ordre des tests est important afin d'optimiser la reconnaissance de l'interface

			int nComBar;
			int dwBaudRate = 38400;
			bool fStatus;
			int hCom = -1;
			Hid.HIDD_ATTRIBUTES TmpHIDATTRIBUTES = HIDATTRIBUTES;

			byte[] baudrateBuffer = new byte[20];

			if (baudrate != null)
			{
				try
				{
					dwBaudRate = int.Parse (baudrate);
				}
				catch
				{
					// On ignore l'erreur: on conserve la valeur par defaut 38400
				}
			}

			// Acces au periphérique Hid
			Microsoft.Win32.SafeHandles.SafeFileHandle hid_tmp = FileIO.CreateFile (
				path, 
				FileIO.GENERIC_READ | FileIO.GENERIC_WRITE, 
				0,		// Non share among any objects
				System.IntPtr.Zero, 
				FileIO.OPEN_EXISTING, 
				FileIO.FILE_FLAG_OVERLAPPED, // File is opened in "overlapped" mode
				0); // Void template file

			// The share mode is 0, so a device already open elsewhere, including in this class,
			// fails here.
			if (hid_tmp.IsInvalid)
			{
				// Erreur lors de l'operation
				return -1;
			}

			// Verifier qu'il s'agit bien de l'interface ?
			TmpHIDATTRIBUTES.Size = Marshal.SizeOf (TmpHIDATTRIBUTES);
			fStatus = Hid.HidD_GetAttributes (hid_tmp, ref TmpHIDATTRIBUTES);
			if (fStatus)
			{
				// hCom starts at -1 and only these two vendor/product pairs give it a type.
				// Anything else falls to the default branch and fails the open.
				if ((TmpHIDATTRIBUTES.VendorID == 0x10C4) && (TmpHIDATTRIBUTES.ProductID == 0xEA80))
				{
					hCom = N_INTERFACE_SILABS;
				}
				if ((TmpHIDATTRIBUTES.VendorID == 0x2504) && (TmpHIDATTRIBUTES.ProductID == 0x0100))
				{
					hCom = N_INTERFACE_KYNETIS;
				}

				switch (hCom)
				{
					case N_INTERFACE_SILABS:
					case N_INTERFACE_KYNETIS:
						break;
					default:
						fStatus = false;
						break;
				}

				if (fStatus) 
				{
					//redefinir le nombre de buffers d'entree à 32
					fStatus = Hid.HidD_SetNumInputBuffers (hid_tmp, 32);
					// A failed buffer setting carries through fStatus and skips the feature
					// reports. The baud rate is sent only to this adapter type; for the other it
					// is parsed but unused.
					if (hCom == N_INTERFACE_SILABS)
					{
						// Configurer l'interface Silabs dans le protocole CONSOLE
						baudrateBuffer[0] = 0x50; // SET_PROPERTY
						baudrateBuffer[1] = 0x00;
						// The speed goes out as three bytes, most significant first: 38400 =
						// 0x009600 gives 0x00, 0x96, 0x00. Speeds above 0xFFFFFF lose their top
						// bits.
						baudrateBuffer[2] = (byte) (dwBaudRate >> 16);
						baudrateBuffer[3] = (byte) (dwBaudRate >> 8);
						baudrateBuffer[4] = (byte) (dwBaudRate >> 0);
						baudrateBuffer[5] = 0x00;
						baudrateBuffer[6] = 0x00;
						baudrateBuffer[7] = 0x03;
						baudrateBuffer[8] = 0x01;
						if (fStatus)
						{
							fStatus = Hid.HidD_SetFeature (hid_tmp, baudrateBuffer, 9);
						}
						// The buffer is reused, and only its first two bytes go out with this
						// second report.
						baudrateBuffer[0] = 0x41; // CHANGE_MODE
						baudrateBuffer[1] = 0x01; // CONSOLE
						if (fStatus)
						{
							fStatus = Hid.HidD_SetFeature (hid_tmp, baudrateBuffer, 2);
						}
					}
				}				
			}

			// A failed attribute read, an unknown device or a rejected setting all release the
			// handle here.
			if (!fStatus)
			{
				hid_tmp.Close ();
				return -1;
			}

			// il y a creation de la Pipe, il s'agit donc de celle que l'on cherche
			nComBar = 0;
			// Creer l'element du type class pipeClass
			pipeClass PipeTemp = new pipeClass ();
			PipeTemp.hidHandle = hid_tmp;
			
			PipeTemp.protocoleCom = PROTOCOLE_XON;
			// Any protocol string whose first three letters, after trimming and upper-casing, are
			// "CON" selects the console protocol. Everything else, including shorter strings,
			// keeps the framed XON protocol.
			protocole = protocole.Trim ().ToUpper ();
			if (protocole.Length > 2)
			{
				if (protocole.Substring (0, 3) == "CON")
				{
					PipeTemp.protocoleCom = PROTOCOLE_CONSOLE;
				}
			}

			// rechercher la position libre dans listPipes
			foreach (pipeClass p in listPipes)
			{
				// Slots stay sorted by hCom and the first gap becomes the new slot. For example,
				// slots 0, 1, 3 give slot 2, inserted at index 2 to keep the order.
				if (p.hCom > nComBar)
				{
					// Trou dans les numeros, on insert ici
					PipeTemp.hCom = nComBar;
					listPipes.Insert (nComBar, PipeTemp);
					break;
				}
				nComBar++;
			}
			// Pas d'insertion
			PipeTemp.hCom = nComBar;
			// After an insertion the count has grown past nComBar, so only a list without gaps
			// appends here.
			if (nComBar == listPipes.Count)
			{
				listPipes.Add (PipeTemp);
			}
			nComBar++;
			// Type plus slot plus one, so a valid handle is never 0.
			return (hCom + nComBar);
		}

		/// <summary>
		/// Sends one upper-cased command and collects the reply. Returns 0 on success, MESSAGE_EMPTY for an
		/// empty command, ON_HANDLE or NOT_OPENED for an unusable handle, MESSAGE_TO_LONG for a frame too long, and other
		/// codes for write, read or reply errors. The status byte of the XON protocol goes to
		/// status.
		/// </summary>
		public int Dialogue (
			int hCom, 
			string commande, 
			ref string reponse, 
			ref int status)
		{
			Microsoft.Win32.SafeHandles.SafeFileHandle hPipe = null;
			byte[] rx_buffer = new byte [256];
			IntPtr hIn = System.IntPtr.Zero;
			IntPtr lpInBuffer = System.IntPtr.Zero;
			IntPtr lpOverlapped = System.IntPtr.Zero;
			NativeOverlapped rWriteIoOverlapped = new NativeOverlapped ();
			byte[] wx_buffer = new byte [HID_REPORT_BUFFER_SIZE];
			int eventStatus = 0;
			int NbByteToRead = 0;
			int NbByteWrite = 0;
			int NbByteToWrite = 0;
			int wait;
			int lastError;
			bool fStatus = false;
			int p;
			int rC = 0; // Code retour rC

			bool fLireMore;
			int cmdLength;
			byte c;
			int i, j = 0;
			int L;
			int accumulateChecksum;

			int protocole = PROTOCOLE_XON;

			reponse = "";
			status = 0;

			if (commande == null || commande == "")
			{
				return Defaut.MESSAGE_EMPTY;
			}

			p = hCom & 0xFFFF;
			p--; // p est le numero pour le vecteur IN, OUT
			if (p < 0)
			{
				return Defaut.ON_HANDLE;
			}

			hPipe = null;

			// rechercher la structure correspondant a hCom
			foreach (pipeClass PipeTemp in listPipes)
			{
				// A match with a null handle leaves hPipe null, which becomes NOT_OPENED at fin.
				if (PipeTemp.hCom == p)
				{
					hPipe = PipeTemp.hidHandle;
					protocole = PipeTemp.protocoleCom;
					if (hPipe == null)
					{
						// Anomalies dans la structure: on sort
						break;
					}
					#region Creer les vecteurs IN/OUT, Overlapped
					//////// Create IN event to use Win32 event
					hIn = FileIO.CreateEvent (
						IntPtr.Zero, 
						false,		// pas de reset manuel
						false,		// pas d'assertion du signal a l'initalisation
						"");
					rWriteIoOverlapped.OffsetLow = 0;
					rWriteIoOverlapped.OffsetHigh = 0;
					rWriteIoOverlapped.EventHandle = hIn;
					// Create the overlapped event. Must be closed before exiting
					// to avoid a handle leak.
					lpInBuffer = Marshal.AllocHGlobal (HID_REPORT_BUFFER_SIZE);
					// These blocks and the event are released only at fin, so every exit after
					// this point must go through fin.
					lpOverlapped = Marshal.AllocHGlobal (Marshal.SizeOf (rWriteIoOverlapped));
					// Allocate memory for the OVERLAPPED structure.
					Marshal.StructureToPtr (rWriteIoOverlapped, lpOverlapped, false);
					#endregion

					switch (PipeTemp.protocoleCom)
					{
						case PROTOCOLE_XON:
							#region PROTOCOLE XON 
							// Emission du message 
							if (commande.Length > 0)
							{
								commande = commande.ToUpper ();
								cmdLength = commande.Length;
								// The frame is STX, three length digits, the command, two hex
								// checksum digits and ETX, so it is the command length plus 7.
								// Byte 0 of the report carries that frame length.
								wx_buffer[0] = (byte) (cmdLength + 7);
								accumulateChecksum = 0;
								i= 0;
								while (i < cmdLength)
								{
									// The checksum is the sum of the upper-cased characters,
									// keeping the low byte. For "AB", 0x41 + 0x42 = 0x83, framed
									// as STX "002AB83" ETX, nine bytes.
									accumulateChecksum += commande[i++];
								}
								commande = "" + (char) STX + cmdLength.ToString ("D3") + commande + ((byte) accumulateChecksum).ToString ("X2") + (char) ETX;

								// Byte 0 holds the length, leaving 63 bytes, so commands longer
								// than 56 characters are refused.
								if (commande.Length > HID_REPORT_BUFFER_SIZE - 1)
								{
									// Message trop long
									rC = Defaut.MESSAGE_TO_LONG;
									goto fin;
								}
								// soit 63 caracteres transmis au maximum
								for (i = 1; i < commande.Length + 1; i++)
								{
									wx_buffer[i] = (byte) commande[i - 1];
								}
								// The rest of the 64-byte report is zeroed so no bytes from an
								// earlier report go out.
								for (; i < HID_REPORT_BUFFER_SIZE; i++)
								{
									wx_buffer[i] = 0x00;
								}

								// Cancels any I/O still pending on the handle before the shared
								// OVERLAPPED is reused for this write.
								FileIO.CancelIo (hPipe);
								NbByteWrite = 0;
								// The whole report is always written, and a short write gives
								// ON_EMISS_2.
								NbByteToWrite = HID_REPORT_BUFFER_SIZE;
								fStatus = FileIO.WriteFile (
									hPipe,
									wx_buffer, 
									NbByteToWrite, 
									ref NbByteWrite, 
									lpOverlapped);
				
								// Process result of an immediate return by "write"
								if (fStatus == false) 
								{	
									lastError = Marshal.GetLastWin32Error ();
									// On ERROR_IO_PENDING the write then gets ten seconds
									// to finish.
									if (lastError == FileIO.ERROR_IO_PENDING)
									{
										// get status of Task
										eventStatus = FileIO.WaitForSingleObject (hIn, 10000);
					
										switch (eventStatus) 
										{
											case FileIO.WAIT_OBJECT_0:
												// get status of i/o
												fStatus = true;
												if (FileIO.GetOverlappedResult (
													hPipe,
													lpOverlapped, 
													ref NbByteWrite, 
													false))
												{
													fStatus = true;
												}
												else
												{
													rC = Defaut.ON_EMISS;
												}
												break;

											case FileIO.WAIT_TIMEOUT:
												// cancel i/o
												fStatus = false;
												rC = Defaut.TO_EMISS;
												break;

											default:
												fStatus = false;
												rC = Defaut.ON_EMISS_1;
												break;
										}
									}
									else
									{
										rC = Defaut.EMISS_IMPOSSIBLE;
										if (lastError == FileIO.ERROR_DEVICE_NOT_CONNECTED)
										{
											rC = Defaut.DEVICE_DISCONNECTED;
											// ERROR_DEVICE_NOT_CONNECTED
										}
									}
								}
								if (fStatus && NbByteToWrite != NbByteWrite)
								{
									fStatus = false;
									rC = Defaut.ON_EMISS_2;
								}
							}
							
							if (!fStatus)
							{
								goto fin;
							}
							// Le message de commande a ete envoye au uC distant
							// Ici on genere la reception
							fLireMore = true;
							p = 0; // etat de la reception

							j = 0;
							for (i = 0; i < rx_buffer.Length; i++)
							{
								rx_buffer[i] = 0x00;
							}

							// The first wait is 100 ms. Once a significant byte has arrived, the
							// wait grows to 1000 ms per report.
							wait = 100;
							NbByteToRead = HID_REPORT_BUFFER_SIZE;
							fStatus = true;
							while (fLireMore)
							{
								L = 0; 
								// Read the output report using ReadFile().
								fStatus = FileIO.ReadFile (
									hPipe, 
									lpInBuffer,
									NbByteToRead,
									ref L, 
									lpOverlapped);

								// Only the first error code is kept and later failures don't
								// overwrite it, except a disconnected device, which always gives
								// DEVICE_DISCONNECTED.
								if (fStatus == false) 
								{
									lastError = Marshal.GetLastWin32Error ();
									if (lastError == FileIO.ERROR_IO_PENDING)
									{
										// Wait
										// get status of Task
										eventStatus = FileIO.WaitForSingleObject (hIn, wait);
										switch (eventStatus) 
										{
											case FileIO.WAIT_OBJECT_0:
												// get status of i/o
												if (FileIO.GetOverlappedResult (
													hPipe, 
													lpOverlapped, 
													ref L, 
													false))
												{
													fStatus = true;
													break;
												}
												if (rC == 0) { rC = Defaut.ON_REC; }
												break;

											case FileIO.WAIT_TIMEOUT:
												fStatus = false;
												if (rC == 0)
												{
													rC = Defaut.TO_REC;
													// A timeout before any acknowledgement gives TO_REC_ACK;
													// after one it gives TO_REC.
													if (p == 0) { rC = Defaut.TO_REC_ACK; }
												}
												break;
											default:
												fStatus = false;
												if (rC == 0) { rC = Defaut.ON_REC_1; }
												break;
										}
									}
									else
									{
										fStatus = false;
										if (rC == 0) { rC = Defaut.REC_IMPOSSIBLE; }
										if (lastError == FileIO.ERROR_DEVICE_NOT_CONNECTED) { rC = Defaut.DEVICE_DISCONNECTED; }
									}
								}
								// Process result of an immediate return 
								if (fStatus && NbByteToRead != L)
								{
									fStatus = false;
									if (rC == 0) { rC = Defaut.ON_REC_2; }
								}
								if (fStatus == false)
								{
									goto fin;
								}

								// recuperer dans wx_buffer le contenu de lpInBuffer
								Marshal.Copy (lpInBuffer, wx_buffer, 0, L);

								// Dergler les octets recu jusqu'a une fin ou une erreur
								cmdLength = wx_buffer[0]; 
								// Byte 0 of each input report is the number of payload bytes that
								// follow. The state p carries over from one report to the next.
								for (i = 0; i < cmdLength; i++)
								{
									c = wx_buffer[i + 1];

									// States: 0 waits for ACK, NAK, XOFF or a status byte above
									// 0x7F. 1 follows ACK/NAK and expects XOFF or a status byte. 2
									// waits for XON to end, XERR for an error, or STX to start the
									// data. 3 stores data bytes until ETX.
									switch (p) // de 0 à 3 maximum
									{
										case 0:
											if (c == ACK)
											{
												p = 1;
											}
											if (c == NAK)
											{
												// NAK records ON_REC_NAK, but reading goes on until the
												// closing XON.
												rC = Defaut.ON_REC_NAK;
												p = 1;
											}
											if (c == XOFF)
											{
												p = 2;
											}
											if (c > 0x7F)
											{
												status = c;
												p = 2;
											}
											if (p > 0)
											{
												wait = 1000;
											}
											continue;
										case 1:
											// Attente d'un XOFF immediat
											if (c == XOFF)
											{
												p = 2;
												continue;
											}
											if (c > 0x7F)
											{
												status = c;
												p = 2;
												continue;
											}
											// Any other byte here is recorded as ON_REC_XOFF, and if it
											// is XON the exchange ends at once.
											rC = Defaut.ON_REC_XOFF; // Etait un char><XOFF semble etre une erreur (semble un defaut de fonctionnement)
											p = 2;
											if (c != XON)
											{
												continue;
											}
											// Sinon: on sort
											fLireMore = false;
											continue;
										case 2:
											// Attente d'un XON en imediat
											if (c == XON)
											{
												fLireMore = false;
												continue;
											}
											if (c == XERR)
											{
												if (rC == 0) { rC = Defaut.ON_REC_XERR; }
												fLireMore = false;
												continue;
											}
											// Data is loaded once only and only while no error is
											// recorded, so a second STX frame is not stored.
											if (rC == 0 && c == STX && j == 0)
											{
												p = 3;
											}
											continue;
										case 3: // Chargement du message
											if (c == XON)
											{
												// XON inside the data means no ETX came first.
												rC = Defaut.ON_REC_ETX;
												fLireMore = false;
											}
											else if (c == XERR)
											{
												if (rC == 0) { rC = Defaut.ON_REC_XERR; }
												fLireMore = false;
											}
											else if (c == ETX)
											{
												p = 2;
											}
											else // Sinon on continue le chargement du buffer
											{
												if (j == rx_buffer.Length) Array.Resize (ref rx_buffer, j * 2);
												rx_buffer[j++] = c;
											}
											break;
									}
								}
							}
							#endregion
							goto fin;
						case PROTOCOLE_CONSOLE:
							#region PROTOCOLE CONSOLE
							if (commande.Length > 0)
							{
								commande = commande.ToUpper ();
								cmdLength = commande.Length;
								// The report length is the command plus the CR added below, so
								// commands longer than 62 characters are refused.
								wx_buffer[0] = (byte) (cmdLength + 1);
								commande += "\r";

								if (commande.Length > HID_REPORT_BUFFER_SIZE - 1)
								{
									// Message trop long
									rC = Defaut.MESSAGE_TO_LONG;
									goto fin;
								}
								// soit 63 caracteres transmis au maximum
								for (i = 1; i < commande.Length + 1; i++)
								{
									wx_buffer[i] = (byte) commande[i - 1];
								}
								for (; i < HID_REPORT_BUFFER_SIZE; i++)
								{
									wx_buffer[i] = 0x00;
								}

								FileIO.CancelIo (hPipe);
								NbByteWrite = 0;
								NbByteToWrite = HID_REPORT_BUFFER_SIZE;
								fStatus = FileIO.WriteFile (
									hPipe,
									wx_buffer, 
									NbByteToWrite, 
									ref NbByteWrite, 
									lpOverlapped);
				
								// Process result of an immediate return by "write"
								if (fStatus == false) 
								{	
									lastError = Marshal.GetLastWin32Error ();
									if (lastError == FileIO.ERROR_IO_PENDING)
									{
										// get status of Task
										eventStatus = FileIO.WaitForSingleObject (hIn, 10000);
					
										switch (eventStatus) 
										{
											case FileIO.WAIT_OBJECT_0:
												// get status of i/o
												fStatus = true;
												if (FileIO.GetOverlappedResult (
													hPipe,
													lpOverlapped, 
													ref NbByteWrite, 
													false))
												{
													fStatus = true;
												}
												else
												{
													rC = Defaut.ON_EMISS;
												}
												break;

											case FileIO.WAIT_TIMEOUT:
												// cancel i/o
												fStatus = false;
												rC = Defaut.TO_EMISS;
												break;

											default:
												fStatus = false;
												rC = Defaut.ON_EMISS_1;
												break;
										}
									}
									else
									{
										rC = Defaut.EMISS_IMPOSSIBLE;
										if (lastError == FileIO.ERROR_DEVICE_NOT_CONNECTED)
										{
											rC = Defaut.DEVICE_DISCONNECTED;
											// ERROR_DEVICE_NOT_CONNECTED
										}
									}
								}
								if (fStatus && NbByteToWrite != NbByteWrite)
								{
									fStatus = false;
									rC = Defaut.ON_EMISS_2;
								}
							}
							
							if (!fStatus)
							{
								goto fin;
							}
							// Le message de commande a ete envoye au uC distant
							// Ici on genere la reception
							fLireMore = true;
							p = 0; // etat de la reception

							j = 0;
							for (i = 0; i < rx_buffer.Length; i++)
							{
								rx_buffer[i] = 0x00;
							}

							wait = 100;
							NbByteToRead = HID_REPORT_BUFFER_SIZE;
							fStatus = true;
							while (fLireMore)
							{
								L = 0; 
								// Read the output report using ReadFile().
								fStatus = FileIO.ReadFile (
									hPipe, 
									lpInBuffer,
									NbByteToRead,
									ref L, 
									lpOverlapped);

								if (fStatus == false) 
								{
									lastError = Marshal.GetLastWin32Error ();
									if (lastError == FileIO.ERROR_IO_PENDING)
									{
										// Wait
										// get status of Task
										eventStatus = FileIO.WaitForSingleObject (hIn, wait);
										switch (eventStatus) 
										{
											case FileIO.WAIT_OBJECT_0:
												// get status of i/o
												if (FileIO.GetOverlappedResult (
													hPipe, 
													lpOverlapped, 
													ref L, 
													false))
												{
													fStatus = true;
													break;
												}
												if (rC == 0) { rC = Defaut.ON_REC; }
												break;

											case FileIO.WAIT_TIMEOUT:
												fStatus = false;
												if (rC == 0)
												{
													rC = Defaut.TO_REC;
													if (p == 0) { rC = Defaut.TO_REC_ACK; }
												}
												break;
											default:
												fStatus = false;
												if (rC == 0) { rC = Defaut.ON_REC_1; }
												break;
										}
									}
									else
									{
										fStatus = false;
										if (rC == 0) { rC = Defaut.REC_IMPOSSIBLE; }
										if (lastError == FileIO.ERROR_DEVICE_NOT_CONNECTED) { rC = Defaut.DEVICE_DISCONNECTED; }
									}
								}
								// Process result of an immediate return 
								if (fStatus && NbByteToRead != L)
								{
									fStatus = false;
									if (rC == 0) { rC = Defaut.ON_REC_2; }
								}
								if (fStatus == false)
								{
									goto fin;
								}

								// recuperer dans wx_buffer le contenu de lpInBuffer
								Marshal.Copy (lpInBuffer, wx_buffer, 0, L);

								// Dergler les octets recu jusqu'a une fin ou une erreur
								cmdLength = wx_buffer[0]; 
								for (i = 0; i < cmdLength; i++)
								{
									c = wx_buffer[i + 1];

									// States: 0 waits for a space (data follows), CR, ':' or the
									// prompt. 1 stores data until CR, LF, ':', the prompt, '!' or
									// '?'. 2 expects LF after CR. 3 waits for the prompt. 4 reads
									// the character after ':'.
									switch (p) // de 0 à 4 maximum
									{
										case 0:
											if (c == BLANC) // " "
											{
												p = 1;
											}
											if (c == CR) 
											{
												p = 2;
											}
											if (c == DEUXPOINTS) // ":"
											{
												p = 4;
											}
											if (p > 0)
											{
												wait = 1000;
												break;
											}
											if (c == PROMPT)
											{
												fLireMore = false;
											}
											break;
										case 2:
											// Attente d'un LF immediat
											if (c == LF) // LF
											{
												p = 3;
											}
											else if (c == PROMPT)
											{
												fLireMore = false;
											}
											else
											{
												p = 3;
												// A CR followed by neither LF nor the prompt is
												// recorded as ON_REC_ACK, and the prompt is still awaited.
												rC = Defaut.ON_REC_ACK;
											}
											break;
										case 4:
											// After ':' the result is ON_REC_ACK unless the next
											// character is '!' (ON_REC_XERR) or '?' (ON_REC_NAK). A prompt
											// there ends the exchange with ON_REC_ACK.
											rC = Defaut.ON_REC_ACK;
											if (c == PROMPT)
											{
												fLireMore = false;
												break;	
											}
											p = 3;
											if (c == EXCLAMATION)
											{
												rC = Defaut.ON_REC_XERR;
												fLireMore = false;
											}
											else if (c == INTERROGATION)
											{
												rC = Defaut.ON_REC_NAK;
												fLireMore = false;
											}
											break;

										case 3: // Attente du prompt
											if (c == PROMPT)
											{
												fLireMore = false;
											}
											break;
										case 1:
											if (c == CR)
											{
												p = 2;
											}
											else if (c == LF)
											{
												p = 3;
											}
											else if (c == DEUXPOINTS)
											{
												p = 4;
											}
											else if (c == PROMPT)
											{
												fLireMore = false;
											}
											else if (c == EXCLAMATION)
											{
												rC = Defaut.ON_REC_XERR;
												fLireMore = false;
											}
											else if (c == INTERROGATION)
											{
												rC = Defaut.ON_REC_NAK;
												fLireMore = false;
											}
											else // Sinon on continue le chargement du buffer
											{
												if (j == rx_buffer.Length) Array.Resize (ref rx_buffer, j * 2);
												rx_buffer[j++] = c;
											}
											break;
									}
									// je cherche a eviter une erreur dans le transfert, et il faut que l'acquittement arrive
									if (!fLireMore)
									{
										break;
									}
								}
							}
							goto fin;
							#endregion
						default:
							goto fin;
					}
				}
			}
			// A missing handle returns NOT_OPENED here before anything is released, since nothing was
			// allocated for it.
			fin:
			if (hPipe == null)
			{
				return Defaut.NOT_OPENED;
			}

			// Pending reads are cancelled, and their end awaited, before the buffer and
			// OVERLAPPED memory are freed, because overlapped I/O may still write into them.
			FileIO.CancelIo (hPipe);
			FileIO.GetOverlappedResult (hPipe, lpOverlapped, ref NbByteWrite, true);
				
			Marshal.FreeHGlobal (lpInBuffer);
			Marshal.FreeHGlobal (lpOverlapped);
			FileIO.CloseHandle (hIn);

			if (rC != 0)
			{
				return rC;
			}
			// No stored data and no error returns 0 with an empty reply.
			if (j == 0)
			{
				return 0;
			}
			char[] txt = new char [j];
			for (i = 0; i < j; i++)
			{
				txt[i] = (char) rx_buffer[i];
			}
			reponse = new string (txt);

			// Dualite uC Bt: le uC distant gere le Prefixe
			if (protocole == PROTOCOLE_CONSOLE)
			{
				// Console replies are returned as received, with no length or checksum check.
				return 0;
			}

			// A framed reply needs at least three length digits and two checksum digits.
			if (reponse.Length < 5)
			{
				reponse = "";
				return Defaut.ON_REC_LONG; // Foramt de la reponse est suspect
			}

			int L1, CheckSum1, CheckSum2;
			L1 = 0;
			CheckSum1 = 0;
			CheckSum2 = 0;
			try
			{
				L1 = int.Parse (reponse.Substring (0, 3));
			}
			catch
			{
				reponse = "";
				return Defaut.ON_REC_LONG; 
			}
			reponse = reponse.Substring (3);
			// The decimal length must equal the body length. For example, "002OK9A" has length 2
			// and body "OK".
			if (L1 != (reponse.Length - 2))
			{
				reponse = "";
				return Defaut.ON_REC_LONG; // Echec, le format de reponse est suspect
			}

			try
			{
				CheckSum1 = int.Parse (reponse.Substring (reponse.Length - 2, 2), NumberStyles.AllowHexSpecifier);
			}
			catch
			{
				reponse = "";
				return Defaut.ON_REC_CHKS; 
			}
			reponse = reponse.Substring (0, reponse.Length - 2);
			
			for(L1 = 0; L1 < reponse.Length; L1++)
			{
				CheckSum2 += reponse[L1];
			}
			// Checksum over the body as on sending, low byte only: 'O' + 'K' = 0x4F + 0x4B = 0x9A,
			// which matches "9A".
			CheckSum2 &= 0xFF;
			if (CheckSum2 != CheckSum1)
			{
				reponse = "";
				return Defaut.ON_REC_CHKS; // Echec, le checksum est errone
			}

			// rC is 0 here.
			return rC;
		}

		/// <summary>
		/// Closes the pipe whose slot matches the handle. A handle whose low 16 bits are 0 or one
		/// that is not open is ignored, and 0 is still returned.
		/// </summary>
		public int Close(int hCom)
		{
			// 0 = Ok
			// Libéré hCom

			int p;
			int nComBar = 0;

			// Extraire le rang de hCom: il commence a partir de 1
			p = hCom & 0xFFFF;
			p--; // p est le numero pour le vecteur IN, OUT
			if (p < 0)
			{
				return 0;
			}

			// rechercher la structure correspondant a hCom
			foreach (pipeClass PipeTemp in listPipes)
			{
				if (PipeTemp.hCom == p)
				{
					PipeTemp.hidHandle.Close ();
					// The break right after removal keeps the enumerator from advancing over the
					// changed list.
					listPipes.RemoveAt (nComBar);
					break;
				}
				nComBar++;
			}
			return 0;
		}

		/// <summary>
		/// After this, every earlier handle gives NOT_OPENED from Dialogue.
		/// </summary>
		public int CloseAll ()
		{
			foreach (pipeClass p in listPipes)
			{
				if (p.hidHandle != null)
				{
					p.hidHandle.Close ();
				}
			}
			listPipes.Clear ();
			return 0;
		}

		/// <summary>
		/// Fills listPaths with the paths of present HID interfaces whose vendor and product match
		/// one of the two adapters, then sorts them.
		/// </summary>
		private void FindDevices(ref System.Guid hidGuid)
		{
			/*************************************************************************
				Fonction de recherche des devices HID
			*************************************************************************/
			DeviceManagement.SP_DEVICE_INTERFACE_DATA MyDeviceInterfaceData = new DeviceManagement.SP_DEVICE_INTERFACE_DATA();
	
			IntPtr MyDeviceInfoSet = IntPtr.Zero; 
			IntPtr MemberString = IntPtr.Zero;


			int BufferSize = 0;
			bool Result;
			bool MoreDevices;
			int MemberIndex = 0;
			string Path;

			Microsoft.Win32.SafeHandles.SafeFileHandle hid_tmp;
			Hid.HIDD_ATTRIBUTES TmpHIDATTRIBUTES = HIDATTRIBUTES;

			listPaths.Clear();

			// Initialise structure
			MyDeviceInterfaceData.cbSize = Marshal.SizeOf(MyDeviceInterfaceData);
		
			//Use SetupDiGetClassDevs() to get back a handle to a device information set, HIDClassGuid
			MyDeviceInfoSet = DeviceManagement.SetupDiGetClassDevs(
				ref hidGuid, 
				IntPtr.Zero, 
				IntPtr.Zero, 
				DeviceManagement.DIGCF_PRESENT | DeviceManagement.DIGCF_INTERFACEDEVICE);
			
			if(MyDeviceInfoSet != IntPtr.Zero)
			{
				// PHASE 1: Recherche du path du device
				MoreDevices = true;
				while (MoreDevices == true)
				{
					//Use SetupDiEnumDeviceInterfaces() to get the interface members (with DeviceInterfaceData)
					MoreDevices = DeviceManagement.SetupDiEnumDeviceInterfaces(
						MyDeviceInfoSet, 
						IntPtr.Zero, 
						ref hidGuid, 
						MemberIndex, 
						ref MyDeviceInterfaceData);

					// The first detail call only reports the size needed. The buffer is then
					// allocated and the call repeated.
					if (MoreDevices == true)
					{
						// recherche de la largeur du champ des infos
						DeviceManagement.SetupDiGetDeviceInterfaceDetail (
							MyDeviceInfoSet, 
							ref MyDeviceInterfaceData, 
							MemberString, 
							0, 
							ref BufferSize, 
							IntPtr.Zero);

						// recuperer la place necessaire au champ description
						MemberString = Marshal.AllocHGlobal (BufferSize);
						// cbSize must be 4 plus the char size in a 32-bit process and 8 in a
						// 64-bit one, because of structure packing. Any other value makes the call
						// fail.
						Marshal.WriteInt32 (
							MemberString, 
							IntPtr.Size == 4 ? 4 + Marshal.SystemDefaultCharSize : 8);
						Result = DeviceManagement.SetupDiGetDeviceInterfaceDetail (
							MyDeviceInfoSet, 
							ref MyDeviceInterfaceData, 
							MemberString, 
							BufferSize, 
							ref BufferSize, 
							IntPtr.Zero);

						if (Result)
						{
							// The device path follows the 4-byte cbSize field.
							IntPtr pDevicePathName = 
								new IntPtr (MemberString.ToInt64 ()+ 4);
							Path  = Marshal.PtrToStringAuto (pDevicePathName);
							hid_tmp = FileIO.CreateFile (
								Path, 
								FileIO.GENERIC_READ | FileIO.GENERIC_WRITE, 
								0,		// Non share among any objects
								System.IntPtr.Zero, 
								FileIO.OPEN_EXISTING, 
								FileIO.FILE_FLAG_OVERLAPPED, // File is opened in "overlapped" mode
								0); // Void template file

							// A device already held open fails this exclusive open and is left out
							// of the list.
							if (!hid_tmp.IsInvalid)
							{
								// Verifier que c'est un device de correspondance
								// 0x10C4 ... 0xEA80
								// 0x2504 ... 0x0100
								TmpHIDATTRIBUTES.Size = Marshal.SizeOf (TmpHIDATTRIBUTES);
								Result = Hid.HidD_GetAttributes (hid_tmp, ref TmpHIDATTRIBUTES);
								if (Result)
								{
									Result = false;
									if ((TmpHIDATTRIBUTES.VendorID == 0x10C4) && (TmpHIDATTRIBUTES.ProductID == 0xEA80))
									{
										Result = true;
									}
									if ((TmpHIDATTRIBUTES.VendorID == 0x2504) && (TmpHIDATTRIBUTES.ProductID == 0x0100))
									{
										Result = true;
									}
								}
								if (Result)
								{
									listPaths.Add (Path);
								}
								hid_tmp.Close ();
							}
						}
					}
					// The buffer is freed on every pass, including when the detail call fails.
					if (MemberString != IntPtr.Zero)
					{
						Marshal.FreeHGlobal (MemberString);
					}
					MemberString = IntPtr.Zero;
					MemberIndex = MemberIndex + 1;
				}
				//Before we quit the routine, free the device information list
				DeviceManagement.SetupDiDestroyDeviceInfoList(MyDeviceInfoSet);
			}
			listPaths.Sort ();
		}

		#region Traitement des variables abstraites static, const, readonly

		/// <summary>
		/// One open adapter: its slot number, handle and selected protocol.
		/// </summary>
		private class pipeClass
		{
			public int hCom;
			public SafeFileHandle hidHandle;
			public int protocoleCom;
		}
		#endregion
	}
	#endregion
}
