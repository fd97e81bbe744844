/*
 * Holds the program's shared settings and texts as public static fields. These cover the Russian
 * captions, questions and error messages shown in dialogs, log lines, a logging flag, a log file
 * name and length limit, three byte arrays under password names, and a colour list for drawing
 * graphs. None of the fields is const or readonly, so any code can reassign them at runtime and
 * every reader then sees the new value. As static field initialisers, the values are set once when
 * the class is first used.
 */
using System.Drawing;
using System.Windows.Forms;

namespace MODBUS_config
{
    /// <summary>
    /// Every member is static, so callers read them as Constants.Name without creating an instance.
    /// </summary>
    public class Constants
    {
        /// <summary>
        /// Starts empty; as a plain static field it keeps whatever value code assigns to it later.
        /// </summary>
        public static string ApplicationDIR = "";

        //строки лога
        public static string LOGresetCOM = "Установлены базовые настройки порта.";
        public static string LOGstartSearch = "Запущен процесс поиска устройств на порте.";
        public static string LOGbreakSearch = "Процесс поиска устройств прерван пользователем.";
        /// <summary>
        /// Ends with a colon and a space so a device count can be appended, e.g. adding 3 gives
        /// "Процесс поиска устройств завершен. Найдено устройств: 3".
        /// </summary>
        public static string LOGendSearch = "Процесс поиска устройств завершен. Найдено устройств: ";
        public static string LOGbaudChange = "Изменена скорость обмена.";
        public static string LOGparityChange = "Изменен паритет.";
        public static string LOGstopbitChange = "Изменено количество стоп бит.";

        //тексты сообщений
        public static string WarningCaption = "Внимание!";
        public static string ErrorCaption = "Ошибка!";
        public static string OkCaption = "Ok";
        public static string MsgExchangeCaption = "Обмен с устройством";
        /// <summary>
        /// Like several messages below, this ends with a space so that another text can be joined
        /// to it without adding a separator.
        /// </summary>
        public static string MsgReadAll = "Чтение всех параметров прибора. ";
        public static string MsgRWParams = "Идет обмен с прибором ";
        public static string MsgProcessBreak = "Прервать процесс?";
        public static string MsgRWAbort = "Обмен с прибором прерван пользователем. ";
        public static string OkWrite = "Запись успешно завершена.";
        public static string ErrReadDef = "Ошибка чтения параметров из прибора. Неопознанная.";
        public static string ErrReadParam = "Ошибка чтения параметров из прибора. Cм. журнал сообщений.";
        public static string ErrWriteDef = "Ошибка записи параметров в прибор. Неопознанная.";
        public static string ErrWriteParam = "Ошибка записи параметров в прибор. Cм. журнал сообщений.";
        public static string MsgWriteExParam = "Запись новых параметров обмена с прибором. ";
        public static string MsgReadExParam = "Чтение параметров идентификации прибора. ";
        public static string MsgReadParam = "Чтение параметров прибора. ";
        public static string MsgWriteQ = "Записать параметры в прибор? ";
        public static string ExchangeStartText = "Начать процедуру обмена с прибором? ";
        /// <summary>
        /// Worded as a yes/no question, so it is meant to be shown with a confirmation choice
        /// rather than as a plain notice.
        /// </summary>
        public static string WriteAllStartText = "При редактировании каждый параметр мгновенно записывается в прибор. Вы хотите произвести верификационную запись значений всех параметров прибора? ";
        public static string ExchangeStopText = "Остановить обмен с прибором? ";
        public static string ExchangeErrStopText = "Нет связи с прибором! Обмен остановлен! Проверьте связь и питание прибора и повторите попытку.";
        /// <summary>
        /// Logging is off by default; the flag is mutable, so it can be switched on while the
        /// program runs.
        /// </summary>
        public static bool EnableLOG = false;
        public static string ErrorDef = "Ошибка. Неопознанная.";
        public static string ExchangeStopNowText = "Идёт работа с прибором. Прервите текущий обмен и повторите попытку.";
        public static string InitStartText = "Вы действительно хотите восстановить по умолчанию значения всех параметров в памяти прибора? ";
        public static string LOGfile = "";
        /// <summary>
        /// Declared as uint, so the limit can never be negative.
        /// </summary>
        public static uint LOGLength = 10000;
        public static string MsgCalib = "Начать калибровку?";
        public static string MsgDef = "Восстановить заводские значения параметров? ";
        public static string MsgReset = "Выполнить аппаратный перезапуск прибора?";
        public static string MsgRestore = "Восстановить заводские значения калибровочных коэффициентов? ";
        public static string MsgVerify = "Проверить на совпадение копию калибровочных коэффициентов? ";
        public static string MsgWriteParam = "Запись параметров в прибор. ";
        /// <summary>
        /// Pairs with SaveSetErrText below: one covers loading settings and the other saving them
        /// when no device is selected.
        /// </summary>
        public static string OpenSetErrText = "Прибор не выбран. Выберите сначала прибор для загрузки параметров.";
        //пароли
        public static byte[] psvd_Adjuster = new byte[17];
        /// <summary>
        /// The array sizes come only from these initialisers: 17 bytes each for psvd_Adjuster and
        /// psvd_DQC, and 3 for psvd_Debug. The fields are not readonly, so the arrays, or the
        /// elements inside them, can be replaced at runtime.
        /// </summary>
        public static byte[] psvd_Debug = { 0, 0, 0 };
        public static byte[] psvd_DQC = new byte[17];

        /// <summary>
        /// Текст ошибки сохранения настроек приборов без выбора прибора
        /// </summary>
        public static string SaveSetErrText = "Прибор не выбран. Выберите сначала прибор для сохранения его параметров.";

        /// <summary>
        /// список цветов для вывода графиков на экран
        /// </summary>
        public static Color[] ColorList = new Color[] {
            Color.White,
            Color.Black,
            Color.Gray,
            Color.Silver,
            Color.Olive,
            Color.Green,
            Color.LimeGreen,
            Color.LawnGreen,
            Color.Cyan,
            Color.DeepSkyBlue,
            Color.SkyBlue,
            Color.SteelBlue,
            Color.Navy,
            Color.Blue,
            Color.MediumSlateBlue,
            Color.BlueViolet,
            Color.Violet,
            Color.Magenta,
            Color.DeepPink,
            Color.Crimson,
            Color.Red,
            Color.RosyBrown,
            Color.Coral,
            Color.Khaki,
            Color.Yellow,
            Color.Orange,
            Color.Gold,          
            Color.Tan
        };
       
    }
}
