using System;
using System.Collections.Generic;
using System.Collections;
using System.Windows.Forms;
using System.Net;
using System.Net.Sockets;
using System.Text;
using Microsoft.Win32;

namespace DaldeTia.Com
{ 
	#region Class OnErrorOnWritePropertyNotificationArgs
	//****************************************************
	//Declaration of the structure used in the OnErrorOnWritePropertyNotification event
	//****************************************************
	public class OnErrorOnWritePropertyNotificationArgs : EventArgs
	{
		//Constructor
		//---------------------------------------------------------
		internal OnErrorOnWritePropertyNotificationArgs()
		{
            _ev1 = "";
            _ev2 = "";
            _ev3 = "";
            _ev4 = 0;
            _ev5 = 0;
		}

		//Variables declaration
		//---------------------------------------------------------
		private string _ev1;
		private string _ev2;
		private string _ev3;
		private Int32 _ev4;
		private Int32 _ev5;

		//Copying data
		//---------------------------------------------------------
		internal void Init(string ev1, string ev2, string ev3, Int32 ev4, Int32 ev5)
		{
            _ev1 = ev1;
            _ev2 = ev2;
            _ev3 = ev3;
            _ev4 = ev4;
            _ev5 = ev5;
		}

		//Access to the members content from the external world
		//---------------------------------------------------------
		public string Ev1 { get { return _ev1; } set { _ev1 = value; } }
		public string Ev2 { get { return _ev2; } set { _ev2 = value; } }
		public string Ev3 { get { return _ev3; } set { _ev3 = value; } }
		public Int32 Ev4 { get { return _ev4; } set { _ev4 = value; } }
		public Int32 Ev5 { get { return _ev5; } set { _ev5 = value; } }

	}
	#endregion
	#region Class OnErrorOnUseMethodNotificationArgs
	//****************************************************
	//Declaration of the structure used in the OnErrorOnUseMethodNotification event
	//****************************************************
	public class OnErrorOnUseMethodNotificationArgs : EventArgs
	{
		//Constructor
		//---------------------------------------------------------
		internal OnErrorOnUseMethodNotificationArgs()
		{
            _ev1 = "";
            _ev2 = "";
            _ev3 = "";
            _ev4 = 0;
            _ev5 = 0;
		}

		//Variables declaration
		//---------------------------------------------------------
		private string _ev1;
		private string _ev2;
		private string _ev3;
		private Int32 _ev4;
		private Int32 _ev5;

		//Copying data
		//---------------------------------------------------------
		internal void Init(string ev1, string ev2, string ev3, Int32 ev4, Int32 ev5)
		{
            _ev1 = ev1;
            _ev2 = ev2;
            _ev3 = ev3;
            _ev4 = ev4;
            _ev5 = ev5;
		}

		//Access to the members content from the external world
		//---------------------------------------------------------
		public string Ev1 { get { return _ev1; } set { _ev1 = value; } }
		public string Ev2 { get { return _ev2; } set { _ev2 = value; } }
		public string Ev3 { get { return _ev3; } set { _ev3 = value; } }
		public Int32 Ev4 { get { return _ev4; } set { _ev4 = value; } }
		public Int32 Ev5 { get { return _ev5; } set { _ev5 = value; } }

	}
	#endregion
}
namespace DaldeTia.Com
{
	class DrvMiEth
	{
		// constantes ACSII
		const int STX=0x02;
		const int ETX=0x03;
		const int ACK=0x06;
		const int NAK=0x15;
		const int XOFF=0x13;
		const int XON=0x1A;
		const int XERR=0x17;
		const int CR=0x0D;
		const int LF=0x0A;
		const int BLANC=0x20;
		const int PROMPT=0x3E;
		const int DEUXPOINTS=0x3A;
		const int EXCLAMATION=0x21;
		const int INTERROGATION=0x3F;

		//constantes pour class internes
		const int PROTOCOLE_XON=0;
		const int PROTOCOLE_CONSOLE=1;

		static int NextInstanceID;
		static long ClassInstanceCount;
		public readonly int InstanceID;

		//=== Classes internes ===
		class pipeClass 
		{
			public int hCom;					// id= index in listPipes
			public TcpClient tcp=null;
			public string adrIP = null;		//adr de 4 octets IP inclu . inclu le port si existant
			public Int16 port;				//port
			public int protocoleCom;		    //protocole de communication
		}


		ArrayList listAdrIP = new ArrayList();
		List<pipeClass> listPipes = new List<pipeClass>();

		readonly Char[] point = new Char[]{'.'};

		//---------------------------------------------------------
		//  Constructeur de la classe
		//---------------------------------------------------------
		public DrvMiEth()
		{
			// InstanceID values are handed out in order starting at 0 and are not reused.
			InstanceID = NextInstanceID++;
			System.Threading.Interlocked.Increment(ref ClassInstanceCount);
		}

		//---------------------------------------------------------
		//  Destructeur de la classe
		// On ferme le port COM 
		//---------------------------------------------------------
		~DrvMiEth()
		{
			// The finalizer closes every TCP link this instance still holds and lowers the shared
			// instance count.
			CloseAll();
			System.Threading.Interlocked.Decrement(ref ClassInstanceCount);
		}

		public static long InstanceCount
		{
			get { return ClassInstanceCount;}
		}

		//*************************************************************************
		//*************************************************************************
		//
		//							METHODES 
		//
		//*************************************************************************
		//*************************************************************************
		
		//=============================================================
		// verifie un path. 
		//	path comporte 5 digits
		// renvoie true/false valide/non valide.
		//=============================================================
		public bool Test_Path(string path)
		{
			int i;
			String[] sArray;

			try
			{
				sArray = path.Split(point, StringSplitOptions.RemoveEmptyEntries);
				// A path is four IPv4 octets plus the port, and only port 10001 is accepted.
				if(sArray.Length!=5)return false;
				
				for(i=0;i<4;i++)
				{
					 int octet=int.Parse(sArray[i]);
					if(octet<0 || octet>255)return false;
				}
				int port=int.Parse(sArray[4]);
				if(port!=10001)return false;
				return true;
			}
			catch
			{}
			return false;
		}

		//=================================
		//		      Version
		//=================================
		public string version{ get { return "Classe DrvMiEth version 1.0.0.0  02.12.2011"; }}



		//=================================
		//     Trouve Appareils
		//=================================
		string[] FindDevices()
		{
			int broadcastPort= 30704;
			DateTime dt1;
			DateTime dt2;
			double dms;
			TimeSpan ts;
			bool status;

			listAdrIP.Clear();

			// commande diffusee, a l'adresse que donne DALDETIA_ETH_DISCOVERY quand elle est posee
			string adrDiffusion = Environment.GetEnvironmentVariable("DALDETIA_ETH_DISCOVERY");
			IPEndPoint iep = new IPEndPoint(IPAddress.Parse(adrDiffusion ?? "255.255.255.255"), broadcastPort);
			byte[] sendbuf = new Byte[9];
			sendbuf[0]=0x10;
			byte[] data = sendbuf;
			UdpClient udpc = new UdpClient();

            try
            {
                // A 9-byte datagram whose first byte is 0x10 is broadcast on UDP 30704. Each
                // device that answers is listed as its address with the fixed port 10001 appended.
                udpc.Send(data, data.Length, iep);

                // The first answer gets 100 ms. Later answers get only 10 ms each, so discovery
                // ends shortly after the last device replies.
                dms = 100.0;	// temps attente reponse premier octet
                status = true;
                while (true)
                {
                    dt1 = DateTime.Now;
                    // The wait is a busy poll that keeps a CPU core busy until data or the
                    // timeout.
                    while (udpc.Available == 0)
                    {
                        dt2 = DateTime.Now;
                        ts = dt2.Subtract(dt1);
                        if (ts.TotalMilliseconds > dms)
                        {
                            status = false;
                            break;
                        }
                    }
                    if (!status) break;
                    data = udpc.Receive(ref iep);
                    listAdrIP.Add(iep.Address.ToString() + ".10001");
                    dms = 10.0;	// temps attente reponse octet suivant (timeout entre 2 echanges octets)	
                }
                udpc.Close();
            }
            catch
            {
                // Any socket error discards the partial list, so discovery returns either all
                // devices found or none.
                udpc.Close();
                listAdrIP.Clear();
            }

			if(listAdrIP.Count==0)
				return new string[0];
			
			// The list is sorted as strings, so "10.0.0.10.10001" comes before "10.0.0.9.10001".
			listAdrIP.Sort();
			return (string[]) listAdrIP.ToArray(typeof(string));
		}

		//=================================
		//     Ouverture du port virtuel 
		//  renvoie entree dans listPipe hCom >o
		// <0 si erreur
		//=================================

		public int Open(string path, string baudrate,string protocole, string prefixe)
		{
			int i;

			i=path.LastIndexOf('.');
			if(i<=0) return -1;

			pipeClass pipe = new pipeClass();
			pipe.adrIP = path.Substring(0,i);
			pipe.port=Convert.ToInt16(path.Substring(i+1));
			pipe.tcp = new TcpClient();

			try
			{
				// connecter au peripherique
				pipe.tcp.Connect(pipe.adrIP, pipe.port);
			}
			catch(Exception e)
			{
				pipe.tcp.Close();
				return -1;
			}

			// recherche une entree disponible
			i=0;
			pipe.protocoleCom=PROTOCOLE_XON;
			protocole=protocole.Trim().ToUpper();
			// Any protocol string starting with "CON" after trimming and upper-casing selects
			// console mode; anything else selects the framed XON protocol.
			if(protocole.Length>2 && protocole.Substring(0,3)=="CON")pipe.protocoleCom=PROTOCOLE_CONSOLE;
			// listPipes is kept sorted by hCom. The first gap in 0,1,2,… gets the new pipe, so
			// handles of closed links are reused.
			foreach(pipeClass p in listPipes)
			{
				if(p.hCom>i)
				{
					pipe.hCom=i;
					listPipes.Insert(i,pipe);
					break;
				}
				i++;
			}
			// With no gap, the pipe is appended after the last slot. When a gap was found, i still
			// equals that slot, so the Add is skipped.
			pipe.hCom=i;
			if(i==listPipes.Count)
				listPipes.Add(pipe);

			i++;
			// The returned handle is the slot plus one, so 0 is never a valid handle. A failed
			// connect returns -1.
			return i;
		}

		//=================================
		//     Realise dialogue en ascii sur liaison serie
		//  hCom: handle com defini a l'ouverture
		//  command commande a transmettre
		//  reponse donnee recue
		//  status mot de status du peripherique
		//=================================
		public int Dialogue(int hCom,string commande, ref string reponse,ref int status)
		{
			pipeClass pipe=null;
			int i,j=0,k;
			byte b;
			byte[] tx;
			byte[] rx = new Byte[10];
			bool continu=true;
			int l=0;
			int phase=0;
			TcpClient tcp=null;
			byte[] rxb=new byte[256];
			int protocole=0;

			DateTime dt3;
			DateTime dt4;
			TimeSpan elapsedSpan;
	
			DateTime dt1=DateTime.Now;

			// effacer donnees utilisateurs
			reponse="";
			status=0;

			// test parametres
			if(commande==null || commande=="")return Defaut.MESSAGE_EMPTY;

			// recherche Handle Com
			k=(hCom & 0xffff);
			k--;
			// An empty slot index returns ON_HANDLE, different from NOT_OPENED for an unknown
			// handle and DEVICE_DISCONNECTED for a dead link.
			if(k<0)return Defaut.ON_HANDLE;
			foreach(pipeClass p in listPipes)
				if(p.hCom==k)
				{
					pipe=p;
					tcp = p.tcp;
					protocole=p.protocoleCom;
					break;
				}
			if(pipe==null)return Defaut.NOT_OPENED;
			if(tcp==null)return Defaut.DEVICE_DISCONNECTED;
			if(tcp.Connected==false)
			{
				tcp.Close();
				pipe.tcp=null;
				return Defaut.DEVICE_DISCONNECTED;
			}
			NetworkStream ns;
			try
			{
				ns = tcp.GetStream();
			}
			catch
			{
				tcp.Close();
				pipe.tcp=null;
				return Defaut.DEVICE_DISCONNECTED;
			}
			ASCIIEncoding asen = new ASCIIEncoding();
			string ss=commande.ToUpper();

			switch(protocole)
			{
				// ==================================
				// ============== protocole xon
				// ==================================
				case PROTOCOLE_XON:
					// j starts at 0 from its declaration; it is reused below as the per-byte wait
					// in milliseconds, so the checksum must be built before j is set to 100.
					for(i=0;i<ss.Length;i++)
						j+=ss[i];
					j&=0xff;

					// Frame is STX, three-digit decimal length, the upper-cased command, two hex
					// digits of checksum, ETX. The checksum is the byte sum of the command masked
					// to 8 bits. For "AB" the sum is 65+66=131, so the frame is STX "002AB83" ETX.
					tx = asen.GetBytes(((Char)STX)+ss.Length.ToString("D3")+ss+j.ToString("X2")+((Char)ETX));

					// envoyer commande
					try
					{
						ns.Flush();
						while(ns.DataAvailable)ns.Read(rx,0,1);
						dt1=DateTime.Now;
						ns.Write(tx,0,tx.Length);
					}
					catch
					{
						tcp.Close();
						pipe.tcp=null;
						return Defaut.DEVICE_DISCONNECTED;
					}
					k=0;
					l=0;
					status=0;
					phase=0;
					ns.ReadTimeout=3000;
				  	// The first byte gets 100 ms. Once an acknowledge, XOFF or error code arrives,
				  	// the gap between bytes grows to 3000 ms.
				  	j=100;	// temps attente reponse premier octet
					while(continu)
					{
						i=0;
						bool status1=true;
						// lire octet suivant
						try
						{
							dt3=DateTime.Now;
							while(ns.DataAvailable==false)
							{
								dt4=DateTime.Now;
								elapsedSpan=dt4.Subtract(dt3);
								if(elapsedSpan.TotalMilliseconds>j)
								{
									status1=false;
									break;
								}
							}
							if(status1)
								i = ns.Read(rx,0,1);
						}
						catch
						{
							if(l==0)
							{
								l=Defaut.TO_REC;				// aucune reponse
								if(phase==0)l=Defaut.TO_REC_ACK;	// pas de confirmation
							}
							break;
						}
						// No byte arrived within the wait. An error code already set is kept;
						// otherwise TO_REC_ACK means nothing was confirmed (still in phase 0) and TO_REC
						// means it was confirmed but the reply stopped.
						if(i==0)
						{
							// chien de garde
							// on ne recoit plus de donnees le xon n'est jamais arrive, ni le caractere stx
							if(l!=0)break;
							l=Defaut.TO_REC;				// aucune reponse
							if(phase!=0)break;
							l=Defaut.TO_REC_ACK;				// pas de confirmation
							break;
						}
						// traiter l'octet recu
						b=rx[0];
						switch(phase)
						{
							// en attente confirmation
							case 0:
								if(b==ACK) phase=1;	// confirmation
								if(b==NAK) {l=Defaut.ON_REC_NAK; phase=1;}
								if(b==XOFF)phase=2;	// mode reponse direct
								// code erreur
								if(b>0x7f) {status=b;phase=2;}
								if(phase!=0)j=3000;
								break;
							// En attente Debut de reponse
							case 1:
								if(b==XOFF)phase=2;	// on recoit reponse direct
								else
								{
									if(b>0x7f) // code erreur
									{
										status=b;
										phase=2;
									}
									else
									{
										l=Defaut.ON_REC_XOFF;	// lack stx attendu, mais pas xon 
										phase=2;
										if(b==XON)continu=false;	// fin mauvaise sans stx
									}
								}
								break;
							// En attente xon , ne recoit plus que xon,xerr, code erreur
							case 2:
								if(b==XON)continu=false;
								else if(b==XERR)
								{
									if(l==0)l=Defaut.ON_REC_XERR;
									continu=false;
								}
								else if(l==0 && b==STX) phase=3;
								break;
							// phase attente cumul reponse
							case 3:
								if(b==XON)continu=false;
								else if(b==XERR) 
								{
									if(l==0)l=Defaut.ON_REC_XERR;
									continu=false;
								}
								else if(l==0)
								{
									if(b==ETX) phase=2;					// fin reponse
									else if(k<rxb.Length && b>0x1f && b<0x7f)rxb[k++]=b; // cumul reponse si digit valide
								}
								break;
						}
					}
					break;
				// ==================================
				// ============== protocole console
				// ==================================
				case PROTOCOLE_CONSOLE:
					tx = asen.GetBytes(ss+"\r");
					// envoyer commande
					try
					{
						ns.Flush();
						while(ns.DataAvailable)ns.Read(rx,0,1);
						dt1=DateTime.Now;
						ns.Write(tx,0,tx.Length);
					}
					catch
					{
						tcp.Close();
						pipe.tcp=null;
						return Defaut.DEVICE_DISCONNECTED;
					}
					k=0;
					l=0;
					status=0;
					phase=0;
					ns.ReadTimeout=3000;
				  	j=100;	// temps attente reponse premier octet
					while(continu)
					{
						i=0;
						bool status1=true;
						// lire octet suivant
						try
						{
							dt3=DateTime.Now;
							while(ns.DataAvailable==false)
							{
								dt4=DateTime.Now;
								elapsedSpan=dt4.Subtract(dt3);
								if(elapsedSpan.TotalMilliseconds>j)
								{
									status1=false;
									break;
								}
							}
							if(status1)
								i = ns.Read(rx,0,1);
						}
						catch
						{
							if(l==0)
							{
								l=Defaut.TO_REC;				// aucune reponse
								if(phase==0)l=Defaut.TO_REC_ACK;	// pas de confirmation
							}
							break;
						}
						if(i==0)
						{
							// chien de garde
							// on ne recoit plus de donnees le xon n'est jamais arrive, ni le caractere stx
							if(l!=0)break;
							l=Defaut.TO_REC;				// aucune reponse
							if(phase!=0)break;
							l=Defaut.TO_REC_ACK;				// pas de confirmation
							break;
						}
						// traiter l'octet recu
						b=rx[0];
						switch(phase)
						{
							// en attente confirmation
							case 0:
								if(b==BLANC) phase=1;	// confirmation	' '
								if(b==CR)phase=2;	// mode reponse direct  CR
								if(b==DEUXPOINTS)phase=4;	// erreur ':'
								// In console mode the first byte gets 100 ms. After the echo
								// (blank), CR or ':' arrives, the gap between bytes grows to 1000
								// ms. A bare '>' in phase 0 ends the exchange with an empty reply.
								if(phase!=0)j=1000;
								else if(b==PROMPT)continu=false;
								break;
							// En attente Debut de reponse
							case 2:
								if(b==LF) phase=3;	// on recoit reponse direct LF 
								else if(b==PROMPT)continu=false;
								else
								{
									phase=3;
									l=Defaut.ON_REC_ACK;	// recu pas LF
								}
								break;
							// After ':' any byte sets ON_REC_ACK by default. '!' and '?' refine it to ON_REC_XERR
							// or ON_REC_NAK and stop at once, while '>' stops with ON_REC_ACK.
							case 4:			// erreurs
								l=Defaut.ON_REC_ACK;
								if(b==PROMPT) continu=false;
								else
								{
									phase=3;
									if(b==EXCLAMATION) { l=Defaut.ON_REC_XERR; continu=false; }  // erreur 
									else if(b==INTERROGATION)  {l=Defaut.ON_REC_NAK;continu=false;}  // erreur 
								}
								break;
							// En attente non >
							case 3:
								if(b==PROMPT)continu=false;
								break;
							case 1:		// attente reponse
								if(b==CR)phase=2;	// mode reponse directe  CR
								else if(b==LF)phase=3;	// mode reponse direct  LF
								else if(b==DEUXPOINTS)phase=4;	// erreur DEUXPOINTS
								else if(b==PROMPT)continu=false;
								else if(b==EXCLAMATION) { l=Defaut.ON_REC_XERR; continu=false; }  // erreur 
								else if(b==INTERROGATION)  {l=Defaut.ON_REC_NAK;continu=false;}  // erreur 
								else if(k<rxb.Length && b>0x1f && b<0x7f)rxb[k++]=b; // cumul reponse si digit valide
								break;
						}
					}
					break;
			}

			dt4=DateTime.Now;
			elapsedSpan=dt4.Subtract(dt1);

			// A missing confirmation may mean the link is gone. A UDP probe to the device decides
			// whether the pipe is dropped and DEVICE_DISCONNECTED is returned instead of TO_REC_ACK.
			if(l==Defaut.TO_REC_ACK)
			{
				if(TestConnexion(pipe)==false)
				{
					tcp.Close();
					pipe.tcp=null;
					l=Defaut.DEVICE_DISCONNECTED;
				}
			}
			// erreur driver
			if(l!=0)return l;

			if(tcp.Connected==false)
			{
				tcp.Close();
				pipe.tcp=null;
				return Defaut.DEVICE_DISCONNECTED;
			}

			// lire reponse
			reponse = Encoding.ASCII.GetString(rxb,0,k);
			if(reponse=="")return 0;
			if(protocole==PROTOCOLE_CONSOLE)return 0;

			// verif longueur
			if(reponse.Length<5) {reponse="";return Defaut.ON_REC_LONG;}
			i=0;
			j=0;
			try
			{
				i=int.Parse(reponse.Substring(0,3));
			}
			catch {reponse="";return Defaut.ON_REC_LONG;}
			reponse=reponse.Substring(3);
			if(i!=(reponse.Length-2)) {reponse="";return Defaut.ON_REC_LONG;}

			// verif checksum
			try
			{
				j=int.Parse(reponse.Substring(reponse.Length-2,2),System.Globalization.NumberStyles.AllowHexSpecifier);
			}
			catch {reponse="";return Defaut.ON_REC_CHKS;}
			reponse=reponse.Substring(0,reponse.Length-2);
			k=0;
			for(i=0;i<reponse.Length;i++)
				k+=reponse[i];
			k &= 0xff;
			if(k!=j) { reponse="";return Defaut.ON_REC_CHKS;}
			return 0;
		}

		//=================================
		//     Ferme port comX 
		//=================================
		public int Close(int hCom)
		{
			int k;
			int j=0;

			k=(hCom & 0xffff);
			k--;
			if(k<0)return 0;
			foreach(pipeClass pipe in listPipes)
			{
				if(pipe.hCom==k)
				{
					if(pipe.tcp!=null)pipe.tcp.Close();
					// j tracks the list position so RemoveAt takes the matched pipe. The loop
					// breaks right after, which keeps the foreach from seeing the modified list.
					listPipes.RemoveAt(j);
					break;
				}
				j++;
			}

			return 0;
		}

		//=================================
		//     Ferme tous les ports
		//=================================
		public int CloseAll()
		{
			foreach(pipeClass pipe in listPipes)
				if(pipe.tcp!=null)pipe.tcp.Close();
			listPipes.Clear();
					
			return 0;
		}

		//=================================
		//     Liste les ports circuit disponibles 
		//=================================
		public string[] availabledPorts{ get { return FindDevices();}}


		//*************************************************************************
		//*************************************************************************
		//
		//******************      METHODES PRIVEES        **************************
		//
		//*************************************************************************
		//*************************************************************************

		//=================================
		//  Verifie que l'équipement répond
		//=================================
		bool TestConnexion(pipeClass pipe)
		{
			int broadcastPort= 30704;
			DateTime dt1;
			DateTime dt2;
			TimeSpan ts;
			bool status;

			// commande diffusee
			IPEndPoint iep = new IPEndPoint(IPAddress.Parse(pipe.adrIP), broadcastPort);
			byte[] sendbuf = new Byte[9];
			sendbuf[0]=0x10;
			byte[] data = sendbuf;
			UdpClient udpc = new UdpClient();
			try
			{
				udpc.Send(data, data.Length, iep);
			}
			catch
			{
				// A device that can't be reached counts as one that does not answer.
				udpc.Close();
				return false;
			}

			status = true;
			dt1=DateTime.Now;
			while(udpc.Available==0)
			{
				dt2 = DateTime.Now;
				ts=dt2.Subtract(dt1);
				if(ts.TotalMilliseconds>100)
				{
					status=false;
					break;
				}
			}
			udpc.Close();
			return status;
		}
	}
}
