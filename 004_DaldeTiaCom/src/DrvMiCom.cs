using System;
using System.Collections.Generic;
using System.IO.Ports;
using System.Text;

namespace DaldeTia.Com
{
  /// <summary>
  /// Classe d'intf de commande du module Com (via USB ou RS232).
  /// </summary>
  internal class DrvMiCom
  {
    private class pipeClass
    {
      public int hCom;
      public System.IO.Ports.SerialPort serialCom;
      public int protocoleCom;
    }

    // caractres utiliss dans les changes
    const int STX     = 0x02;
    const int ETX     = 0x03;
    const int ACK     = 0x06;
    const int NAK     = 0x15;
    const int XOFF    = 0x13;
    const int XON     = 0x1A;
    const int XERR    = 0x17;
    const int XOFFERR = 0x18;

    const int CR        = 0x0D;
    const int LF        = 0x0A;
    const int BLANC     = 0x20;
    const int PROMPT    = 0x3E;
    const int DEUXPOINTS= 0x3A;
    const int EXCLAMATION = 0x21;
    const int INTERROGATION = 0x3F;

    // protocole
    const int PROTOCOLE_XON     = 0;
    const int PROTOCOLE_CONSOLE = 1;

    private static int NextInstanceID;
    private static long ClassInstanceCount;

    /// <summary>
    /// Identifiant de cette instance DrvMiCom
    /// </summary>
    public readonly int InstanceID;

    // version du runtime .Net
    private int runtimeVersion;

    /// <summary>
    /// Constructeur de la classe
    /// </summary>
    public DrvMiCom()
    {
      // Chaque nouvelle instance a son propre ID
      InstanceID = NextInstanceID++;
      System.Threading.Interlocked.Increment(ref ClassInstanceCount);

      // On retient la version du runtime utilis par l'assembly qui appel la DLL
      runtimeVersion = System.Environment.Version.Major;
    }

    /// <summary>
    /// Destructeur de la classe
    /// </summary>
    ~DrvMiCom()
    {
      // ferme toutes les paires conserves dans listPipes
      // sous peine d'erreur si lobjet SerialPort, m'me non ferm,  est collect
      CloseAll();
      System.Threading.Interlocked.Decrement(ref ClassInstanceCount);
    }

    /// <summary>
    /// Compteur d'instance en cours
    /// </summary>
    public static long InstanceCount
    {
      get
      {
        return ClassInstanceCount;
      }
    }

    /// <summary>
    /// Version de la classe
    /// </summary>
    public string version
    {
      get
      {
        return "Classe DrvMiCom version 1.0.1.1  07.02.2013";
      }
    }

    /// <summary>
    /// Liste les ports disponibles
    /// </summary>
    public string[] availabledPorts
    {
      get
      {
        string[] result = System.IO.Ports.SerialPort.GetPortNames();
        Array.Sort(result);
        return result;
      }
    }

    private List<pipeClass> listPipes = new List<pipeClass>();

    /// <summary>
    /// Ouvre la pipe
    /// </summary>
    public int Open(string path, string baudrate, string protocole, string prefixe)
    {
      // Only names beginning with "COM" are accepted. A null path compares lower than "COM" here,
      // so it is rejected as ON_PATH rather than throwing.
      if (string.Compare(path, 0, "COM", 0, 3) != 0)
      {
        // seuls les train COM sont accepts
        return Defaut.ON_PATH;
      }

      // extrait numro de port path\\.\COM* ?
      int ncom;
      try
      {
        // The rest of the name must parse as an integer, so "COM3" gives 3, while "COM" alone or
        // "COM3:" fall into the catch and return ON_PATH.
        ncom = int.Parse(path.Substring(3));
      }
      catch
      {
        // numro COM invalide
        return Defaut.ON_PATH;
      }
      // Port numbers outside 1..255 are refused before any SerialPort is created.
      if (ncom < 1 || ncom > 255)
      {
        // numro COM invalide ?
        return Defaut.ON_PATH;
      }

      // ouvrir la liaison srie COM 
      SerialPort serialCom = new SerialPort();
      serialCom.PortName = path;
      try
      {
        // A baud rate that does not parse returns before Open, so no port is left open on this
        // path.
        serialCom.BaudRate = int.Parse(baudrate);
      }
      catch
      {
        return Defaut.ON_PARAM_BAUD;
      }
      serialCom.Parity = Parity.None;
      serialCom.DataBits = 8;
      serialCom.StopBits = StopBits.One;
      serialCom.Handshake = Handshake.None;
      // Writes give up after 500 ms. Dialogue reports the resulting TimeoutException as TO_EMISS.
      serialCom.WriteTimeout = 500;
      try
      {
        // UnauthorizedAccessException is the usual sign that another process holds the port, so it
        // gets its own code. Every other failure is reported as ON_OPEN.
        serialCom.Open();
      }
      catch (System.UnauthorizedAccessException) // COM occup ?
      {
        return Defaut.ALREADY_USED;
      }
      catch
      {
        return Defaut.ON_OPEN;
      }


      // sous le framework 2.0 ou 3.5, liaison non ouverte dans le contructeur
      // autorise la fonction CLOSE du framework appele depuis le destructeur du SerialPort (finalize)
      // l'erreur pourrait tre vite en appelant la close en dehors du destructeur (la close est idempotante)
      // et aussi en application client ( partir du framework 4.0) de sorte que son garbage collector excute
      // le destructeur QUE dans le process d'excution de la DLL 
      if (runtimeVersion < 4)
      {
        // On runtimes below 4, finalization of the base stream is suppressed while the port is
        // open. Every close path re-registers it before calling Close, and the two calls must stay
        // paired.
        if (serialCom.IsOpen)
        {
          System.GC.SuppressFinalize(serialCom.BaseStream);  
        }
      }


      // attributes une place (handle) gre par l'intrieur
      int hCom = 0;
      pipeClass pipe = new pipeClass();
      // This value is overwritten below by the slot index. The port number itself is not kept in
      // the pipe.
      pipe.hCom = ncom;
      pipe.serialCom = serialCom;
      pipe.protocoleCom = PROTOCOLE_XON;
      protocole = protocole.Trim().ToUpper();
      // Any protocol string starting with "CON" after trimming and upper-casing selects the
      // console protocol. Anything else, including shorter strings, keeps the framed XON protocol.
      // A null protocole throws here, after the port is already open.
      if ((protocole.Length > 2)  &&  (protocole.Substring(0, 3) == "CON"))
      {
        pipe.protocoleCom = PROTOCOLE_CONSOLE;
      }

      // This looks for the first gap in the slot indexes, which the list keeps in ascending order.
      // With slots 0, 1 and 3 in use, the new pipe is inserted at index 2 and gets slot 2. The
      // list is modified only right before the break, so the enumeration is not disturbed.
      foreach (pipeClass p in listPipes)
      {
        if (p.hCom > hCom)
        {
          pipe.hCom = hCom;
          listPipes.Insert(hCom, pipe);
          break;
        }
        hCom++;
      }
      pipe.hCom = hCom;
      // With no gap found, hCom equals Count and the pipe is appended at the end.
      if (hCom == listPipes.Count)
      {
        listPipes.Add(pipe);
      }
      // Handles returned to callers are the slot index plus one, so 0 never designates an open
      // pipe. Dialogue and Close subtract 1.
      hCom++;

      // retourner la 'place'
      return hCom;
    }

    /// <summary>
    /// Ecriture squentielle de commande entre l'hte et le module
    /// </summary>
    public int Dialogue(int hCom, string commande, ref string reponse, ref int status)
    {
      // TIMEOUT_REC_ACK only bounds the wait for the first reply byte. Once the module has
      // answered, the timeout switches to timeoutReception.
      const int TIMEOUT_REC_ACK = 100;
      const int TIMEOUT_REC_MIN = 100;
      const int TIMEOUT_REC_MAX = 350;
      const int TIMEOUT_REC_MINI = 1000;
      const int BACK = 0;

      int idx = 0;

      status = 0;
      reponse = "";

      // Both reponse and status are cleared before any check, so callers always see them reset
      // even on an early error return.
      if (commande == null || commande == "")
      {
        return Defaut.MESSAGE_EMPTY;
      }

      // check handle
      int lehHCom = hCom - 1;
      if (lehHCom < 0)
      {
        return Defaut.ON_HANDLE;
      }

      // rcupre la liaison srie existante de paramtres au handle dpass
      pipeClass pipe = null;
      foreach (pipeClass p in listPipes)
      {
        if (p.hCom == lehHCom)
        {
          pipe = p;
          break;
        }
      }
      if (pipe == null)
      {
        return Defaut.NOT_OPENED;
      }
      SerialPort serialCom = pipe.serialCom;

      // check handle
      if (serialCom == null)
      {
        return Defaut.DEVICE_DISCONNECTED;
      }
      // A port that has closed underneath, for example an unplugged virtual COM port, is closed
      // and its serialCom nulled. The slot stays in listPipes, so later calls on this handle
      // return DEVICE_DISCONNECTED.
      if (!serialCom.IsOpen)
      {
        _CloseSerialCom(pipe);
        return Defaut.VCP_DISCONNECTED;
      }

      // passe la commande en majuscules
      string lacommande = commande.ToUpper();

      #region PROTOCOLE_XON

      if (pipe.protocoleCom == PROTOCOLE_XON)
      {
        // initialise variables
        int intError = 0;
        // The checksum is the sum of the character codes of the upper-cased command, modulo 256.
        // For "AB": 65 + 66 = 131, sent as "83".
        int chks = 0;
        foreach(char c in lacommande)
        {
          chks += c;
        }
        chks &= 0xFF;

        // met la chane dans une trame
        try
        {
          // Stale bytes are dropped in both directions before each command, so an earlier late
          // reply cannot be read as this command's answer.
          serialCom.DiscardOutBuffer();
          serialCom.DiscardInBuffer();
          // The frame is STX, the length as three decimal digits, the command, the checksum as two
          // hex digits, then ETX. For "AB" it is STX "002AB83" ETX. Lengths over 999 produce more
          // than three digits.
          serialCom.Write((char)STX + lacommande.Length.ToString("D3") + lacommande + chks.ToString("X2") + (char)ETX);
        }
        catch (System.TimeoutException)
        {
          intError = Defaut.TO_EMISS;
        }
        catch
        {
          intError = Defaut.VCP_DISCONNECTED;
        }
        if (intError != 0)
        {
          // en cas d'erreur on tente toujours de ferme la liaison srie
          if (!serialCom.IsOpen)
          {
            // modifie handle
            _CloseSerialCom(pipe);
          }

          return intError;
        }

        // initialise variables
        int etat = BACK;
        bool lectureEnCours = true;
        int timeoutMs = TIMEOUT_REC_ACK;
        // 1 500 000 / baud is clamped to 100..350 ms and then raised to at least 1000 ms, so
        // timeoutReception is always 1000 ms. At 9600 baud: 156 ms, kept at 156, then 1000. A
        // BaudRate of 0 would throw here.
        int timeoutReception = Math.Min(TIMEOUT_REC_MAX, Math.Max(TIMEOUT_REC_MIN, 1500000 / serialCom.BaudRate));
        if ((intError == 0) && (timeoutReception < TIMEOUT_REC_MINI))
        {
          timeoutReception = TIMEOUT_REC_MINI;
        }
        serialCom.ReadTimeout = timeoutMs;

        while (lectureEnCours)
        {
          // lecture rponse de l'module
          int rep = -1;
          try
          {
            rep = serialCom.ReadByte();
          }
          catch (System.TimeoutException)
          {
            // on sort du while
            if (intError == 0)
            {
              intError = Defaut.TO_REC;
              // A timeout with no byte received yet is reported as TO_REC_ACK, distinguishing a
              // module that never answered from one that stopped mid-reply.
              if (etat == BACK)
              {
                intError = Defaut.TO_REC_ACK;
              }
            }
            break;
          }
          catch
          {
            // en cas d'erreur de lecture sur IO
            // ou de timeout on sort du while
            intError = Defaut.VCP_DISCONNECTED;
            break;
          }

          // ReadByte returns -1 at end of stream, and that byte is simply skipped.
          if (rep < 0)
          {
            continue;
          }


          // un octet a t lu     
          // on le traite selon l'tat de la machine tats
          byte valeur = (byte)rep;
          // The state holds the last control byte expected. BACK waits for ACK or NAK, ACK waits
          // for XOFF, and XOFF waits for a data frame followed by XON or XERR.
          switch (etat)
          {

            #region ATTENTE_ACK_OU_BACK

            case BACK:
              if (valeur == ACK)
              {
                etat = ACK;
              }

              if (valeur == NAK)
              {
                intError = Defaut.ON_REC_NAK;
                etat = ACK;
              }

              // peut arriver si le module est disabled par exemple
              if (valeur == XOFF)
              {
                etat = XOFF;
              }

              // peut arriver si checksum incorrect ou trame incorrecte par exemple 
              if (valeur == XOFFERR)
              {
                // sur erreur
                intError = Defaut.ON_REC_XERR;
                etat = XOFF;
              }

              // envoy par le module en mode 1wire lorsque la mthode FreeBus rencontre une erreur de bit dans le flux 1wire venant du module...
              if (valeur > 127)
              {
                status = valeur;
                etat = XOFF ;
              }

              // si on a bien reu une rponse du module ...
              // remet timer 1ms par car
              if (etat != BACK)
              {
                // Any recognized first byte switches to the longer per-byte timeout. Unknown bytes
                // keep the short 100 ms wait.
                serialCom.ReadTimeout = timeoutReception;
              }

              break;
            #endregion

            #region ATTENTE_XOFF

            case ACK:
              if (valeur == XOFF)
              {
                etat = XOFF;
              }
              else if (valeur == XOFFERR)
              {
                // peut arriver si le module est disabled par exemple
                // sur erreur
                intError = Defaut.ON_REC_XERR;
                etat = XOFF;
              }

              // envoy par le module en mode 1wire lorsque la mthode FreeBus rencontre une erreur de bit dans le flux 1wire venant du module...
              else if (valeur > 127)
              {
                status = valeur;
                etat = XOFF;
              }

              else
              {
                // An unexpected byte after ACK is recorded as ON_REC_XOFF, but reading continues
                // until XON or a timeout.
                intError = Defaut.ON_REC_XOFF;
                etat = XOFF;
                if (valeur == XON)
                {
                  lectureEnCours = false;
                }

              }

              break;

            #endregion

            #region ATTENTE_XON_OU_XERR_ET_TRAME

            case XOFF:
              if (valeur == XON)
              {
                // trame reue sans erreur
                lectureEnCours = false;
              }
              else if (valeur == XERR)
              {
                // sur erreur
                if (intError == 0)
                {
                  intError = Defaut.ON_REC_XERR;
                }
                lectureEnCours = false;
              }
              else
              {
                // dbut de la trame puis sa charge et enfin sa fin
                if ((intError == 0) && (valeur == STX))
                {
                  StringBuilder str = new StringBuilder();
                  int longueurStr = 0;

                  while (true)
                  {
                    // lit un car dans la trame avec timout ms prdfini
                    try
                    {
                      valeur = (byte)serialCom.ReadByte();
                    }
                    catch (System.TimeoutException)
                    {
                      intError = Defaut.TO_REC_ETX;
                      lectureEnCours = false;
                      break;
                    }
                    catch
                    {
                      intError = Defaut.VCP_DISCONNECTED;
                      lectureEnCours = false;
                      break;
                    }

                    if (valeur == ETX)
                    {
                      // An empty STX ETX frame leaves reponse empty, and Dialogue then returns 0
                      // with no data.
                      if (longueurStr == 0)
                        break;

                      reponse = str.ToString();
                      break;
                    }
                    else
                    {
                      str.Append((Char)valeur);
                      longueurStr++;
                    }
                  }
                }
              }
              break;
              #endregion

          }
        }

        // sauf timeout pas de fin de ligue normale du protocole
        if (intError != 0)
        {
          // pas de fin de ligue normale du protocole
          if (!serialCom.IsOpen)
          {
            // modifie handle
            _CloseSerialCom(pipe);
          }
          return intError;
        }

        // reponse reue ?
        if (reponse == "")
        {
          return 0;
        }
        // On analyse la longueur de la rponse
        if (reponse.Length < 5)
        {
          reponse = "";
          return Defaut.ON_REC_LONG;
        }
        int longueur = 0;
        int chksFromModule = 0;
        try
        {
          longueur = int.Parse(reponse.Substring(0, 3));
        }
        catch
        {
          reponse = "";
          return Defaut.ON_REC_LONG;
        }
        reponse = reponse.Substring(3);
        if (longueur != (reponse.Length - 2))
        {
          reponse = "";
          return Defaut.ON_REC_LONG;
        }
        // on dcode le checksum
        try
        {
          chksFromModule = int.Parse(reponse.Substring(reponse.Length - 2, 2), System.Globalization.NumberStyles.AllowHexSpecifier);
        }
        catch
        {
          reponse = "";
          return Defaut.ON_REC_CHKS;
        }
        // on retire le chks
        reponse = reponse.Substring(0, reponse.Length - 2);

        // on vrifie la checksum
        chks = 0;
        // The checksum is verified with the same modulo-256 sum used for sending, over the data
        // only. On any mismatch reponse is cleared, so callers never get unchecked data.
        for (idx = 0; idx < reponse.Length; idx++)
        {
          chks += reponse[idx];
        }
        chks &= 0xFF;
        if (chks != chksFromModule)
        {
          reponse = "";
          return Defaut.ON_REC_CHKS;
        }

        // gnial a marche nickel
      }
      #endregion

      #region PROTOCOLE_CONSOLE

      if (pipe.protocoleCom == PROTOCOLE_CONSOLE)
      {
        int intError = 0;

        // met la chane dans une trame
        try
        {
          serialCom.DiscardOutBuffer();
          serialCom.DiscardInBuffer();
          // The console protocol sends the upper-cased command followed by a single CR, with no
          // framing or checksum.
          serialCom.Write(lacommande + "\r");
        }
        catch (System.TimeoutException)
        {
          intError = Defaut.TO_EMISS;
        }
        catch
        {
          intError = Defaut.VCP_DISCONNECTED;
        }
        if (intError != 0)
        {
          // on s'assure toujours de fermer le com en cas d'erreur
          if (!serialCom.IsOpen)
          {
            _CloseSerialCom(pipe);
          }
          return intError;
        }

        // initialise variables
        int etat = BACK;
        bool lectureEnCours = true;
        int timeoutMs = TIMEOUT_REC_ACK;
        int timeoutReception = Math.Min(TIMEOUT_REC_MAX, Math.Max(TIMEOUT_REC_MIN, 1500000 / serialCom.BaudRate));
        if ((intError == 0) && (timeoutReception < TIMEOUT_REC_MINI))
        {
          timeoutReception = TIMEOUT_REC_MINI;
        }
        serialCom.ReadTimeout = timeoutMs;

        while (lectureEnCours)
        {
          // lecture rponse de l'module
          int rep = -1;
          try
          {
            rep = serialCom.ReadByte(); // si time out renvoie exception
          }
          catch (System.TimeoutException)
          {
            // on sort du while
            if (intError == 0)
            {
              intError = Defaut.TO_REC;
              if (etat == BACK)
              {
                intError = Defaut.TO_REC_ACK;
              }
            }
            break;
          }
          catch
          {
            // en cas d'erreur de lecture sur IO
            // ou de timeout on sort du while
            intError = Defaut.VCP_DISCONNECTED;
            break;
          }

          if (rep >= 0)
          {
            // un octet a t lu     
            // on le traite selon l'tat de la machine tats
            byte valeur = (byte)rep;
            // Console states: BLANC means the reply text follows, CR waits for LF, DEUXPOINTS
            // reads the status character after ':', and LF waits for the PROMPT that ends the
            // exchange.
            switch (etat)
            {
              #region ATTENTE_BLANC_CR_OU_DEUXPOINTS
              case BACK:
                if (valeur == BLANC)
                {
                  etat = BLANC;
                }

                if (valeur == CR)
                {
                  etat = CR;
                }

                if (valeur == DEUXPOINTS)
                {
                  etat = DEUXPOINTS;
                }

                // si on a rcupr un caractre de rponse attendue ...
                // remet timer 1ms par car
                if (etat != BACK)
                {
                  serialCom.ReadTimeout = timeoutReception;
                  break;
                }

                // sortie normale du protocole
                if (valeur == PROMPT)
                {
                  lectureEnCours = false;
                }
                break;
              #endregion

              #region ATTENTE_FIN_DE_LIGNE
              case CR:
                if (valeur == LF)
                {
                  etat = LF;
                }
                // sortie normale du protocole
                else if (valeur == PROMPT)
                {
                  lectureEnCours = false;
                }
                else
                {
                  // si la rponse est une chaine nulle le module peut renvoyer une fin de ligne ...
                  etat = LF;
                  // A CR that is not followed by LF or PROMPT is flagged ON_REC_ACK, but reading
                  // continues until PROMPT.
                  intError = Defaut.ON_REC_ACK;
                }
                break;
              #endregion

              #region ATTENTE_NOT_ACK_OU_ERREUR
              case DEUXPOINTS:
                // on continue de le '!' pour dire bad request
                // on continue de le '?' pour dire bad parametre
                // PROMPT sent if success. indicates ready to receive next command

                intError = Defaut.ON_REC_ACK;
                if (valeur == PROMPT)
                {
                  // sortie normale du protocole
                  lectureEnCours = false;
                }
                else
                {
                  // on continue jusqu' traiter le PROMPT normal
                  etat = LF;
                  if (valeur == EXCLAMATION)
                  {
                    // sortie normale du protocole
                    intError = Defaut.ON_REC_XERR;
                    lectureEnCours = false;
                  }
                  else if (valeur == INTERROGATION)
                  {
                    // sortie normale du protocole
                    intError = Defaut.ON_REC_NAK;
                    lectureEnCours = false;
                  }
                }
                break;
              #endregion

              #region ATTENTE_PROMPT
              case LF:
                // la rponse est connue
                // on sort du while en attendant promt jet de rponse
                if (valeur == PROMPT)
                {
                  // sortie normale du protocole
                  lectureEnCours = false;
                }
                break;
              #endregion

              #region ATTENTE_TRAME

              case BLANC:
                if (valeur == CR)
                {
                  etat = CR;
                  break;
                }
                else if (valeur == LF)
                {
                  etat = LF;
                  break;
                }
                else if (valeur == DEUXPOINTS)
                {
                  etat = DEUXPOINTS;
                  break;
                }
                // sortie normale du protocole
                else if (valeur == PROMPT)
                {
                  lectureEnCours = false;
                  break;
                }
                etat = LF;
                if (valeur == EXCLAMATION)
                {
                  // sortie normale du protocole
                  intError = Defaut.ON_REC_XERR;
                  lectureEnCours = false;
                }
                else if (valeur == INTERROGATION)
                {
                  // sortie normale du protocole
                  intError = Defaut.ON_REC_NAK;
                  lectureEnCours = false;
                }
                else
                {
                  StringBuilder str = new StringBuilder();
                  str.Append((Char)valeur);

                  // lit les autre car jusqu' la fin de ligne
                  while (true)
                  {
                    // lit un car dans la trame avec timout ms prdfini
                    try
                    {
                      valeur = (byte)serialCom.ReadByte();
                    }
                    catch (System.TimeoutException)
                    {
                      intError = Defaut.TO_REC_ETX;
                      lectureEnCours = false;
                      break;
                    }
                    catch
                    {
                      intError = Defaut.VCP_DISCONNECTED;
                      lectureEnCours = false;
                      break;
                    }
                    // sortie normale du protocole
                    if (valeur == PROMPT)
                    {
                      lectureEnCours = false;
                    }
                    // A PROMPT inside the text also ends the line and stops reading. Text up to
                    // that point is kept as the reply.
                    if (valeur == CR || valeur == PROMPT)
                    {
                      etat = CR;

                      if (str.Length == 0)
                        break;

                      reponse = str.ToString();
                      break;
                    }
                    else
                    {
                      str.Append((Char)valeur);
                    }
                  }
                }
                break;
                #endregion
            }
          }
        }

        // sauf timeout pas de fin de ligue normale du protocole
        if (intError != 0)
        {
          // pas de fin de ligue normale du protocole
          if (!serialCom.IsOpen)
          {
            _CloseSerialCom(pipe);
          }
          return intError;
        }
      }
      #endregion
      return 0;
    }


    /// <summary>
    /// Ferme la pipe
    /// </summary>
    public int Close(int hCom)
    {
      // Handles below 1 were never issued by Open, so closing them succeeds and does nothing.
      int lehHCom = hCom - 1;
      if (lehHCom < 0)
      {
        // toujours bon
        return 0;
      }

      SerialPort serialCom = null;
      int i = 0;
      foreach (pipeClass p in listPipes)
      {
        if (p.hCom == lehHCom)
        {
          serialCom = p.serialCom;
          try
          {
            if (this.runtimeVersion < 4)
            {
              if (serialCom.IsOpen)
              {
                // This re-enables the finalization suppressed in Open before closing. Errors from
                // Close are swallowed so the slot is always freed.
                System.GC.ReRegisterForFinalize(serialCom.BaseStream);
              }
            }
            serialCom.Close();
          }
          catch
          {
          }
          // modifie handle
          listPipes.RemoveAt(i);
          break;
        }
        i++;
      }
      return 0;
    }


    /// <summary>
    /// This closes the port but keeps the pipe in listPipes with serialCom set to null. Only Close
    /// or CloseAll free the slot.
    /// </summary>
    private int _CloseSerialCom(pipeClass pipe)
    {
      // ferm le port srie
      try
      {
        if (this.runtimeVersion <4)
        {
          if (pipe.serialCom.IsOpen)
          {
            System.GC.ReRegisterForFinalize(pipe.serialCom.BaseStream);
          }
        }
        pipe.serialCom.Close();
      }
      catch
      {
      }
      pipe.serialCom = null;
      return 0;
    }

    /// <summary>
    /// Ferme la pipe
    /// </summary>
    public int CloseAll()
    {
      SerialPort serialCom = null;

      foreach (pipeClass p in listPipes)
      {
        // serialCom may be null for pipes closed by _CloseSerialCom. The resulting exception is
        // swallowed, and Clear still drops every pipe.
        serialCom = p.serialCom;
        // ferm le port srie correspondant ...
        try
        {
          if (this.runtimeVersion < 4)
          {
            if (serialCom.IsOpen)
            {
              System.GC.ReRegisterForFinalize(serialCom.BaseStream);
            }
          }
          serialCom.Close();
        }
        catch
        {
        }
      }
      // modifie handle
      listPipes.Clear();
      return 0;
    }
  }
}
