/*
 * Reports a port driver's status without doing any I/O: no ports are listed, Open, Close and
 * CloseAll return 0, and Dialogue always returns 0x1F; only the instance counters change.
 */
using System;

using System.Windows.Forms;

using System.IO.Ports;

namespace DaldeTia.Com
{
	#region \Can\DrvMiCan.cs

	internal class DrvMiCan
	{
		const int STX = 0x02;
		const int ETX = 0x03;
		const int ACK = 0x06;
		const int NAK = 0x15;
		const int XOFF = 0x13;
		const int XON = 0x1A;
		const int XERR = 0x17;

		private static int NextInstanceID;
		/// <summary>
		/// Live-object count, raised in the constructor and lowered in the finalizer, so it falls
		/// only after garbage collection.
		/// </summary>
		private static Int64 ClassInstanceCount;
		public readonly int InstanceID;

		bool[] fCom = new bool[0x100];

		SerialPort[] serialCom = new SerialPort[256];

		public DrvMiCan()
		{
			InstanceID = NextInstanceID++;
			System.Threading.Interlocked.Increment(ref ClassInstanceCount);
			for (int i = 0; i < 256; i++)
			{
				fCom[i] = false;
			}
		}
		~DrvMiCan()
		{
			// Liberer les ressources
			for (int i = 1; i <= 256; i++)
			{
				Close (i);
			}
			System.Threading.Interlocked.Decrement(ref ClassInstanceCount);
		}

		public static long InstanceCount
		{
			get 
			{
				return ClassInstanceCount;
			}
		}

		/// <summary>
		/// Always a new empty array, so a caller enumerating ports finds none.
		/// </summary>
		public string[] availabledPorts
		{
			get {return new string[0];}
		}

		public string version
		{
			get
			{
				return  "Classe DrvMiCan version 1.0.0.0  22.09.2011";
			}
		}

		public int Open(string path, string baudrate, string protocole, string prefixe)
		{
			// 0 = Ok
			// <0 = Erreur Open
			return 0;
		}

		public int Dialogue (
			int hCom, 
			string commande, 
			ref string reponse, 
			ref int status)
		{
			return 0x1F; // l'interface n'est pas prise en charge par cette DLL
		}

		public int Close(int hCom)
		{
			return 0;
		}

		public int CloseAll ()
		{
			return 0;
		}
	}
	#endregion
}
