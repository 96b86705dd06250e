/*
 * Defines the integer error codes that the serial driver returns and turns any code into a
 * readable message. Negative codes come from opening a port, codes in the 30s and 90s from handle,
 * message and link checks, the 100s from sending, the 200s from receiving, and the 1000s form a
 * separate configuration and file group. DrvMiCom's Open and Dialogue return these constants, and
 * GetString picks the message text for a code from one of two string tables, chosen by the
 * thread's current culture. Zero is not among the codes, so a result of 0 from those methods means
 * no error.
 */
using System.Threading;

namespace DaldeTia.Com
{
  /// <summary>
  /// Catalogue des erreurs possibles
  /// </summary>
  public class Defaut
  {
    /// <summary>
    /// Open returns these values when it fails and a handle of 1 or more when it succeeds, so a
    /// caller can tell failure from success by the sign of the result.
    /// </summary>
    public const int ON_PATH = -1;
    public const int ON_OPEN = -2;
    public const int ALREADY_OPENED = -3;
    public const int ALREADY_USED = -4;
    public const int ON_PARAM_BAUD = -5;

    /// <summary>
    /// Dialogue returns ON_HANDLE when the handle it is given is below 1, and NOT_OPENED when no
    /// open pipe in its list has that handle.
    /// </summary>
    public const int NOT_OPENED = 31;
    public const int ON_HANDLE = 32;

    // erreurs locales
    public const int MESSAGE_TO_LONG = 33;
    /// <summary>
    /// Dialogue returns MESSAGE_EMPTY before touching the port when the command is null or "".
    /// </summary>
    public const int MESSAGE_EMPTY = 34;
    public const int MESSAGE_SYNTAXE = 35;
    // gestion liaison
    public const int IO_EXEPTION = 36;
    /// <summary>
    /// DEVICE_DISCONNECTED is returned when a pipe's port reference has already been cleared, while
    /// VCP_DISCONNECTED is returned when the port reports closed or a write or read throws anything
    /// other than a timeout; in both cases the port is then released and later calls fall into the
    /// first case.
    /// </summary>
    public const int DEVICE_DISCONNECTED = 90;
    public const int VCP_DISCONNECTED = 91;

    // erreurs envoi
    public const int EMISS_IMPOSSIBLE = 100;
    /// <summary>
    /// TO_EMISS is returned when the write does not finish within the port's 500 ms write timeout.
    /// </summary>
    public const int TO_EMISS = 101;

    /// <summary>
    /// These five codes share a single message, which GetString returns through one group of
    /// fall-through cases.
    /// </summary>
    public const int ON_EMISS = 120;
    public const int ON_EMISS_1 = 121;
    public const int ON_EMISS_2 = 122;
    public const int ON_EMISS_3 = 123;
    public const int ON_EMISS_4 = 124;

    // erreurs rception
    public const int REC_IMPOSSIBLE = 200;
    /// <summary>
    /// TO_REC_ACK means nothing arrived before the first reply byte, TO_REC means a timeout came
    /// later in the exchange, and TO_REC_ETX means the link went silent in the middle of a reply
    /// frame.
    /// </summary>
    public const int TO_REC_ACK = 201;
    public const int TO_REC_ETX = 202;
    public const int TO_REC = 203;
    /// <summary>
    /// In console mode ON_REC_ACK marks a reply line that did not end as expected or that began
    /// with ':'; in XON mode ON_REC_XOFF marks an unexpected byte after ACK.
    /// </summary>
    public const int ON_REC_ACK = 210;
    public const int ON_REC_XOFF = 211;
    public const int ON_REC_XERR = 212;
    public const int ON_REC_NAK = 213;
    public const int ON_REC_ETX = 214;
    public const int ON_REC = 220;
    public const int ON_REC_1 = 221;
    public const int ON_REC_2 = 222;
    public const int ON_REC_3 = 223;
    public const int ON_REC_4 = 224;
    /// <summary>
    /// ON_REC_LONG and ON_REC_CHKS come from checking an XON reply frame: for the body "003ABCC6",
    /// the length 3 must equal 5-2, and the sum 'A'+'B'+'C' = 198 = 0xC6 must match the last two
    /// hex digits.
    /// </summary>
    public const int ON_REC_LONG = 230;
    public const int ON_REC_CHKS = 231;
    public const int ON_REC_SYNTAXE = 232;

    // erreurs fichiers de configurations
    public const int CONFIG_MODULE_UNEXPECTED = 1000;
    public const int MODULE_IS_NOT_CONFIGURATED = 1001;
    public const int MODULE_IS_NOT_INSTALLED = 1002;
    public const int MODULE_IS_NOT_DETECTED = 1003;
    public const int ADRESSE_MODULE_UNEXPECTED = 1004;
    public const int UNEXPECTED_HANDLE = 1005;
    public const int CONFIG_FILE_IS_NOT_DEFINE = 1006;
    public const int CONFIG_FILE_IS_NOT_EXISTING = 1007;
    public const int CONFIG_FILE_IS_ON_ERROR = 1008;
    public const int SAVE_CONFIG_FILE_IS_NOT_DEFINE = 1009;
    public const int SAVE_CONFIG_FILE_IS_NOT_CREATED = 1010;
    public const int FILE_IS_NOT_DEFINE = 1011;
    public const int FILE_IS_NOT_EXISTING = 1012;
    public const int FILE_IS_ON_ERROR = 1013;

    /// <summary>
    /// Maps an error code to its message by testing the culture first and then switching on the
    /// code, so the same code can give a different message depending on the calling thread.
    /// </summary>
    internal static string GetString(int num_err)
    {
      // The test uses the exact culture name, so "fr-FR" selects the French table, while other
      // French cultures such as "fr-CA" or the neutral "fr" get the other table.
      if (Thread.CurrentThread.CurrentCulture.Name == "fr-FR")
      {
        switch (num_err)
        {
          // erreurs locales
          case ON_PATH: return Defauts_fr.str_ON_PATH;
          case ON_OPEN: return Defauts_fr.str_ON_OPEN;
          case ALREADY_OPENED: return Defauts_fr.str_ALREADY_OPENED;
          case ALREADY_USED: return Defauts_fr.str_ALREADY_USED;
          case ON_PARAM_BAUD: return Defauts_fr.str_ON_PARAM_BAUD;

          case NOT_OPENED: return Defauts_fr.str_NOT_OPENED;
          case ON_HANDLE: return Defauts_fr.str_ON_HANDLE;
          case MESSAGE_TO_LONG: return Defauts_fr.str_MESSAGE_TO_LONG;
          case MESSAGE_EMPTY: return Defauts_fr.str_MESSAGE_EMPTY;
          case MESSAGE_SYNTAXE: return Defauts_fr.str_MESSAGE_SYNTAXE;
          // gestion liaison IO
          case IO_EXEPTION: return Defauts_fr.str_IO_EXEPTION;
          case DEVICE_DISCONNECTED: return Defauts_fr.str_DEVICE_DISCONNECTED;
          // VCP_DISCONNECTED has no separate text and reuses the device-disconnected message.
          case VCP_DISCONNECTED: return Defauts_fr.str_DEVICE_DISCONNECTED;

          // erreurs envoi
          case EMISS_IMPOSSIBLE: return Defauts_fr.str_EMISS_IMPOSSIBLE;
          case TO_EMISS: return Defauts_fr.str_TO_EMISS;
          // ON_EMISS and its four numbered variants fall through to one shared message.
          case ON_EMISS:
          case ON_EMISS_1:
          case ON_EMISS_2:
          case ON_EMISS_3:
          case ON_EMISS_4:
            return Defauts_fr.str_ON_EMISS;

          // erreurs réception
          case REC_IMPOSSIBLE: return Defauts_fr.str_REC_IMPOSSIBLE;
          case TO_REC_ACK: return Defauts_fr.str_TO_REC_ACK;
          case TO_REC_ETX: return Defauts_fr.str_TO_REC_ETX;
          case TO_REC: return Defauts_fr.str_TO_REC;
          case ON_REC_ACK: return Defauts_fr.str_ON_REC_ACK;
          case ON_REC_XOFF: return Defauts_fr.str_ON_REC_XOFF;
          case ON_REC_XERR: return Defauts_fr.str_ON_REC_XERR;
          case ON_REC_NAK: return Defauts_fr.str_ON_REC_NAK;
          case ON_REC_ETX: return Defauts_fr.str_ON_REC_ETX;
          case ON_REC: return Defauts_fr.str_ON_REC;
          // The four numbered reception variants all return the same message as ON_REC.
          case ON_REC_1: return Defauts_fr.str_ON_REC;
          case ON_REC_2: return Defauts_fr.str_ON_REC;
          case ON_REC_3: return Defauts_fr.str_ON_REC;
          case ON_REC_4: return Defauts_fr.str_ON_REC;
          case ON_REC_LONG: return Defauts_fr.str_ON_REC_LONG;
          case ON_REC_CHKS: return Defauts_fr.str_ON_REC_CHKS;
          case ON_REC_SYNTAXE: return Defauts_fr.str_ON_REC_SYNTAXE;

          // erreurs fichiers de configurations
          case CONFIG_MODULE_UNEXPECTED: return Defauts_fr.str_CONFIG_MODULE_UNEXPECTED;
          case MODULE_IS_NOT_CONFIGURATED: return Defauts_fr.str_MODULE_IS_NOT_CONFIGURATED;
          case MODULE_IS_NOT_INSTALLED: return Defauts_fr.str_MODULE_IS_NOT_INSTALLED;
          case MODULE_IS_NOT_DETECTED: return Defauts_fr.str_MODULE_IS_NOT_DETECTED;
          case ADRESSE_MODULE_UNEXPECTED: return Defauts_fr.str_ADRESSE_MODULE_UNEXPECTED;
          case UNEXPECTED_HANDLE: return Defauts_fr.str_UNEXPECTED_HANDLE;
          case CONFIG_FILE_IS_NOT_DEFINE: return Defauts_fr.str_CONFIG_FILE_IS_NOT_DEFINE;
          case CONFIG_FILE_IS_NOT_EXISTING: return Defauts_fr.str_CONFIG_FILE_IS_NOT_EXISTING;
          case CONFIG_FILE_IS_ON_ERROR: return Defauts_fr.str_CONFIG_FILE_IS_ON_ERROR;
          case SAVE_CONFIG_FILE_IS_NOT_DEFINE: return Defauts_fr.str_SAVE_CONFIG_FILE_IS_NOT_DEFINE;
          case SAVE_CONFIG_FILE_IS_NOT_CREATED: return Defauts_fr.str_SAVE_CONFIG_FILE_IS_NOT_CREATED;
          case FILE_IS_NOT_DEFINE: return Defauts_fr.str_FILE_IS_NOT_DEFINE;
          case FILE_IS_NOT_EXISTING: return Defauts_fr.str_FILE_IS_NOT_EXISTING;
          case FILE_IS_ON_ERROR: return Defauts_fr.str_FILE_IS_ON_ERROR;
        }
        // Any code that no case matches, such as 0 or a value outside the catalogue, gets the
        // default French message rather than null.
        return Defauts_fr.str_DEFAULT;
      }

      // This table serves every culture other than "fr-FR" and matches the French switch case for
      // case.
      switch (num_err)
      {
        // erreurs locales
        case ON_PATH: return Defauts.str_ON_PATH;
        case ON_OPEN: return Defauts.str_ON_OPEN;
        case ALREADY_OPENED: return Defauts.str_ALREADY_OPENED;
        case ALREADY_USED: return Defauts.str_ALREADY_USED;
        case ON_PARAM_BAUD: return Defauts.str_ON_PARAM_BAUD;

        case NOT_OPENED: return Defauts.str_NOT_OPENED;
        case ON_HANDLE: return Defauts.str_ON_HANDLE;
        case MESSAGE_TO_LONG: return Defauts.str_MESSAGE_TO_LONG;
        case MESSAGE_EMPTY: return Defauts.str_MESSAGE_EMPTY;
        case MESSAGE_SYNTAXE: return Defauts.str_MESSAGE_SYNTAXE;
        // gestion liaison IO
        case IO_EXEPTION: return Defauts.str_IO_EXEPTION;
        case DEVICE_DISCONNECTED: return Defauts.str_DEVICE_DISCONNECTED;
        // As in the French table, the VCP code shares the device-disconnected text.
        case VCP_DISCONNECTED: return Defauts.str_DEVICE_DISCONNECTED;

        // erreurs envoi
        case EMISS_IMPOSSIBLE: return Defauts.str_EMISS_IMPOSSIBLE;
        case TO_EMISS: return Defauts.str_TO_EMISS;
        case ON_EMISS:
        case ON_EMISS_1:
        case ON_EMISS_2:
        case ON_EMISS_3:
        case ON_EMISS_4:
          return Defauts.str_ON_EMISS;

        // erreurs réception
        case REC_IMPOSSIBLE: return Defauts.str_REC_IMPOSSIBLE;
        case TO_REC_ACK: return Defauts.str_TO_REC_ACK;
        case TO_REC_ETX: return Defauts.str_TO_REC_ETX;
        case TO_REC: return Defauts.str_TO_REC;
        case ON_REC_ACK: return Defauts.str_ON_REC_ACK;
        case ON_REC_XOFF: return Defauts.str_ON_REC_XOFF;
        case ON_REC_XERR: return Defauts.str_ON_REC_XERR;
        case ON_REC_NAK: return Defauts.str_ON_REC_NAK;
        case ON_REC_ETX: return Defauts.str_ON_REC_ETX;
        case ON_REC: return Defauts.str_ON_REC;
        case ON_REC_1: return Defauts.str_ON_REC;
        case ON_REC_2: return Defauts.str_ON_REC;
        case ON_REC_3: return Defauts.str_ON_REC;
        case ON_REC_4: return Defauts.str_ON_REC;
        case ON_REC_LONG: return Defauts.str_ON_REC_LONG;
        case ON_REC_CHKS: return Defauts.str_ON_REC_CHKS;
        case ON_REC_SYNTAXE: return Defauts.str_ON_REC_SYNTAXE;

        // erreurs fichiers de configurations
        case CONFIG_MODULE_UNEXPECTED: return Defauts.str_CONFIG_MODULE_UNEXPECTED;
        case MODULE_IS_NOT_CONFIGURATED: return Defauts.str_MODULE_IS_NOT_CONFIGURATED;
        case MODULE_IS_NOT_INSTALLED: return Defauts.str_MODULE_IS_NOT_INSTALLED;
        case MODULE_IS_NOT_DETECTED: return Defauts.str_MODULE_IS_NOT_DETECTED;
        case ADRESSE_MODULE_UNEXPECTED: return Defauts.str_ADRESSE_MODULE_UNEXPECTED;
        case UNEXPECTED_HANDLE: return Defauts.str_UNEXPECTED_HANDLE;
        case CONFIG_FILE_IS_NOT_DEFINE: return Defauts.str_CONFIG_FILE_IS_NOT_DEFINE;
        case CONFIG_FILE_IS_NOT_EXISTING: return Defauts.str_CONFIG_FILE_IS_NOT_EXISTING;
        case CONFIG_FILE_IS_ON_ERROR: return Defauts.str_CONFIG_FILE_IS_ON_ERROR;
        case SAVE_CONFIG_FILE_IS_NOT_DEFINE: return Defauts.str_SAVE_CONFIG_FILE_IS_NOT_DEFINE;
        case SAVE_CONFIG_FILE_IS_NOT_CREATED: return Defauts.str_SAVE_CONFIG_FILE_IS_NOT_CREATED;
        case FILE_IS_NOT_DEFINE: return Defauts.str_FILE_IS_NOT_DEFINE;
        case FILE_IS_NOT_EXISTING: return Defauts.str_FILE_IS_NOT_EXISTING;
        case FILE_IS_ON_ERROR: return Defauts.str_FILE_IS_ON_ERROR;
      }
      // Unknown codes get the default message from this table.
      return Defauts.str_DEFAULT;
    }

  }
}
