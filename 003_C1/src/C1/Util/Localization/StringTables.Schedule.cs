/*
 * Fills caller-supplied lookup tables with Japanese or Russian translations for the schedule
 * control's design-time text, choosing the language by the prefix of a culture name. The shorter
 * InitTables overload reads the current culture's name and forwards it to the longer overload,
 * which does all the work. Four tables are filled: UI strings keyed by their English text,
 * category names, member descriptions keyed "TypeName.MemberName", and one nested table per editor
 * form keyed by the form's name. Nothing is added for English or for any culture outside the two
 * handled prefixes, so in those cases the tables stay exactly as the caller passed them. Every
 * entry goes in through Hashtable.Add, so the tables must not already hold any of these keys.
 */
namespace C1.Util.Localization
{
	using System;
	using System.Collections;
	using System.Globalization;
	using Resources = System.Resources;

	/// <summary>
	/// Holds only static methods and no state of its own; every table it fills is owned by the
	/// caller.
	/// </summary>
	internal class StringTables
	{

		/// <summary>
		/// Convenience overload with no locale argument; the outcome depends on the culture of the
		/// calling thread at the moment of the call.
		/// </summary>
		internal static void InitTables(Hashtable htDesc, Hashtable htCat, Hashtable htGetStr, Hashtable htForms)
		{
			// CultureInfo.CurrentCulture.Name is a name such as "ja-JP", which selects the
			// Japanese branch below, or "en-US", which returns at once.
			InitTables(htDesc, htCat, htGetStr, htForms, CultureInfo.CurrentCulture.Name);
		}
		
		/// <summary>
		/// Picks one branch by the prefix of locale: "en" returns immediately, "ja" and "ru" add
		/// their entries, and any other name, such as "de-DE", passes every test and adds nothing.
		/// Because only the prefix is tested, "ja" and "ja-JP" behave the same. StartsWith compares
		/// case-sensitively, so "JA-JP" matches no branch. A null locale throws
		/// NullReferenceException at the first test. Calling again with tables already filled for
		/// "ja" or "ru" throws ArgumentException at the first Add, because Hashtable.Add rejects a
		/// key that is already present.
		/// </summary>
		internal static void InitTables(Hashtable htDesc, Hashtable htCat, Hashtable htGetStr, Hashtable htForms, string locale)
		{

			// English strings. will return the original string
			if (locale.StartsWith("en"))
				return;


			// Japanese lo strings
			else if (locale.StartsWith("ja"))
			{
				// strings from Extenders

				htGetStr.Add(@"All Day Sample", @"終日のイベントのサンプル");
				// htGetStr maps an English UI string to its translation. Each key is the exact
				// English text, punctuation included, so "About..." and "About" would be two
				// different keys. "About..." and "Properties" are the same strings
				// DesignerSmartTags passes to C1Localizer.GetString.
				htGetStr.Add(@"About...", @"バージョン情報...");
				htGetStr.Add(@"Actions", @"アクション");
				htGetStr.Add(@"Change Color Scheme", @"配色の変更");
				htGetStr.Add(@"Culture", @"カルチャ");
				htGetStr.Add(@"Data Format", @"データ形式");
				htGetStr.Add(@"Date Format Description", @"日付の形式の説明");
				htGetStr.Add(@"Display Work Time Only", @"稼動時間のみを表示");
				htGetStr.Add(@"Edit Options", @"編集のオプション");
				htGetStr.Add(@"Properties", @"プロパティ");
				htGetStr.Add(@"Please fill all required data source mappings", @"すべてのデータソースマッピングに値を記入してください。");
				htGetStr.Add(@"Please fill the data source mappings for Id/Index property", @"Id／Index プロパティのデータソースマッピングを選択したください。");
				htGetStr.Add(@"Set DataStorage properties", @"DataStorage プロパティの設定");
				htGetStr.Add(@"Show Appointment ToolTip", @"予定のツールチップを表示");
				htGetStr.Add(@"Show Reminder Form", @"再通知フォームを表示");
				htGetStr.Add(@"Show Status Bar", @"ステータスバーを表示");
				htGetStr.Add(@"Show Navigation Bar", @"ナビゲーションバーを表示");
				htGetStr.Add(@"Sample", @"サンプル");
				htGetStr.Add(@"Status Demo String", @"ステータス文字列が表示されます。");
				htGetStr.Add(@"Title Text", @"タイトルテキスト");
				htGetStr.Add(@"View Type", @"ビュー形式");
				htGetStr.Add(@"Appointment Storage", @"Appointment ストレージ");
				htGetStr.Add(@"Category Storage", @"Category ストレージ");
				htGetStr.Add(@"Contact Storage", @"Contact ストレージ");
				htGetStr.Add(@"Label Storage", @"Label ストレージ");
				htGetStr.Add(@"Resource Storage", @"Resource ストレージ");
				htGetStr.Add(@"Status Storage", @"Status ストレージ");
				htGetStr.Add(@"<New data source...>", @"<プロジェクトデータソースの追加...>");
				htGetStr.Add(@"(None)", @"(なし)");
				htGetStr.Add(@"* Required items.", @"* 必須項目です。");

				htGetStr.Add("Unbound mode", "非連結モード");



				// htCat translates category names; each key is the English category name itself.
				htCat.Add("Action", "アクション");
				htCat.Add("Appearance", "表示");
				// The British and American spellings are both keys with the same translation, so a
				// category written either way has an entry.
				htCat.Add("Behaviour", "動作");
				htCat.Add("Behavior", "動作");
				htCat.Add("Client Side Events", "クライアント側イベント");
				htCat.Add("Events", "イベント");
				htCat.Add("Info", "情報");
				htCat.Add("Layout", "レイアウト");
				htCat.Add("Style", "スタイル");
				htCat.Add("Misc", "その他");
				htCat.Add("Data", "データ");
				// "Style" and "Styles" are separate keys and each needs its own entry.
				htCat.Add("Styles", "スタイル");
				htCat.Add("Default Properties", "デフォルトプロパティ");
				htCat.Add("Databindings", "データ連結");




				// htDesc keys are "TypeName.MemberName" strings, here for C1WebSchedule members
				// and, further down, C1WebCalendarInfo members. The {0} to {4} placeholders from
				// the English format are kept in the translated text, so String.Format with the
				// same five arguments in the same order still fills each slot; an index past the
				// supplied arguments would make String.Format throw FormatException.
				htDesc.Add("C1WebSchedule.AppointmentText", "予定で表示するテキストの形式です。{0} = 開始時刻、 {1} = 終了時刻、 {2} = 件名、 {3} = 場所、 {4} = アイコン を示します。");
				htDesc.Add("C1WebSchedule.AutoPostBack", "予定のデータあるいはプロパティが変更された場合サーバーへの自動ポストバックが行われます。EnableCallback プロパティが True に設定された場合データは AJAX コールバックを通して送られます。");
				htDesc.Add("C1WebSchedule.BeforeAppointmentCreate", "予定が作成される前に発生します。");
				htDesc.Add("C1WebSchedule.BeforeAppointmentDelete", "予定が削除される前に発生します。");
				htDesc.Add("C1WebSchedule.BeforeAppointmentUpdate", "予定が更新される前に発生します。");
				htDesc.Add("C1WebSchedule.BeforeViewChange", "ビューが変更する前に発生します。");
				htDesc.Add("C1WebSchedule.CalendarInfo", "日付に関するデータを管理し C1WebSchedule が使用できるようにします。");
				htDesc.Add("C1WebSchedule.ColorScheme", "C1WebSchedule の配色を示します。");
				htDesc.Add("C1WebSchedule.ClientObjectID", "コントロールに関連するクライアント側オブジェクトの ID を取得または設定します。");
				htDesc.Add("C1WebSchedule.Culture", "カルチャ情報。カルチャそれぞれで日付、時間、数字、通貨およびたの情報の表示方法は異なります。Neutral カルチャがサポートされていません。");
				htDesc.Add("C1WebSchedule.DataFilePath", "非連結モードでデータを保存する際使用するファイル名です。");
				htDesc.Add("C1WebSchedule.DataStorage", "C1WebScheduleStorage オブジェクトです。");
				htDesc.Add("C1WebSchedule.DisabledColor", "Enable プロパティが False に設定された場合 WebSchedule が使用する色です。");
				htDesc.Add("C1WebSchedule.EditOptions", "エンドユーザーに許可するアクションです。");
				htDesc.Add("C1WebSchedule.EnableCallback", "コントロールが AJAX コールバックを使用するかどうかを表す値を取得または設定します。");
				htDesc.Add("C1WebSchedule.Height", "コントロールの高さを取得または設定します。");
				htDesc.Add("C1WebSchedule.OnClientBeforeAppointmentCreate", "予定が作成される前にクライアント側で発生します。");
				htDesc.Add("C1WebSchedule.OnClientBeforeAppointmentDelete", "予定が削除される前にクライアント側で発生します。");
				htDesc.Add("C1WebSchedule.OnClientBeforeAppointmentUpdate", "予定が更新される前にクライアント側で発生します。");
				htDesc.Add("C1WebSchedule.OnClientBeforeViewChange", "ビューが変更する前にクライアント側で発生します。");
				htDesc.Add("C1WebSchedule.ScheduleTheme", "スケジュールのスタイルです。");
				htDesc.Add("C1WebSchedule.SelectedDate", "選択された日付を取得または設定します。");
				htDesc.Add("C1WebSchedule.SelectedDates", "C1WebSchedule コントロールの日ビューで選択された日付を表す DateTime オブジェクトのコレクションを取得します。");
				htDesc.Add("C1WebSchedule.ShowAppointmentToolTip", "予定上にマウスが置かれたときにツールチップを表示します。");
				htDesc.Add("C1WebSchedule.ShowReminderForm", "再通知フォームを表示するかどうかを決定します。");
				htDesc.Add("C1WebSchedule.ShowWorkTimeOnly", "日ビューで稼動時間のみを表示するかどうかを表す値を取得または設定します。");
				htDesc.Add("C1WebSchedule.ShowStatusBar", "ステータスバーをコントロールの下部に表示するかどうかを決定します。");
				htDesc.Add("C1WebSchedule.ShowNavigationBar", "コントロールの上部にナビゲーションバーを表示するかどうかを決定します。");
				htDesc.Add("C1WebSchedule.ShowNavigationButtons", "ナビゲーションバーにボタンを表示するかどうかを決定します。");
				htDesc.Add("C1WebSchedule.UseDefaultStyle", "スタイルに値が設定されていない場合デフォルトのスタイルを使用するかどうかを指定します。");
				htDesc.Add("C1WebSchedule.UsedCulture", "コントロールが使用している CultureInfo オブジェクトです。");
				// Two placeholders here: {0} is the start date and {1} the end date, in the same
				// order as in the English format.
				htDesc.Add("C1WebSchedule.TitleText", "ナビゲーションバーに表示するテキストです。 {0} = 開始日 {1} = 終了日 を示します。");
				htDesc.Add("C1WebSchedule.ViewType", "現在のビューです。");
				htDesc.Add("C1WebSchedule.WeekViewStyle", "週ビューに Office2003 または Office2007 スタイルのどちらを使用するかどうかを表す値を取得または設定します。");
				htDesc.Add("C1WebSchedule.Width", "コントロールの幅を取得または設定します。");
				// From here to the end of the branch the keys describe C1WebCalendarInfo members
				// rather than C1WebSchedule.
				htDesc.Add("C1WebCalendarInfo.DateFormatString", "予定および組み込みのダイアログボックスで表示する日付を表す文字列の形式です。");
				htDesc.Add("C1WebCalendarInfo.EndDayTime", "稼働日の終了時刻です。");
				htDesc.Add("C1WebCalendarInfo.StartDayTime", "稼働日の開始時刻です。");
				htDesc.Add("C1WebCalendarInfo.TimeFormatString", "予定および組み込みのダイアログボックスで表示する時間を表す文字列の形式です。");
				htDesc.Add("C1WebCalendarInfo.WeekStart", "最初の稼働日です。");				
				
				

				// Adding strings for C1DateFormatPresetsEditor

				Hashtable cht = new Hashtable();
				// Each editor form gets its own table of captions keyed by English text; "OK" maps
				// to itself, so it has an entry like every other caption.
				cht.Add("OK", "OK");
				cht.Add("Cancel", "キャンセル");
				cht.Add("Date Format editor", "日付形式エディタ");
				cht.Add("Date Format:", "日付の形式:");
				cht.Add("Preview:", "プレビュー:");
				
				// The value stored in htForms is the nested Hashtable, not a string, unlike the
				// values in the other three tables.
				htForms.Add("C1DateFormatPresetsEditor", cht);
				

				// Adding strings for MappingsEditor
				cht = new Hashtable();
				// cht was just pointed at a new Hashtable, so these captions land in a table
				// separate from the date-format editor's. Reusing the previous table would make
				// both htForms entries refer to one shared table.
				cht.Add("Configure", "構成");
				cht.Add("Data Source:", "データソース:");
				cht.Add("Data Member:", "データメンバー:");
				cht.Add("Mappings", "マッピング");

				htForms.Add("MappingsEditor", cht);


				// Adding strings for DataSourceEditorForm
				cht = new Hashtable();
				cht.Add("OK", "OK");
				cht.Add("Cancel", "キャンセル");
				cht.Add("DataSource Editor", "DataSource エディタ");
				
				// Only these three form names get tables; any other form name has no entry in
				// htForms.
				htForms.Add("DataSourceEditorForm", cht);				

			}
			// Russian lo strings
			else if (locale.StartsWith("ru"))
			{

				// strings from Extenders
				htGetStr.Add(@"All Day Sample", @"Пример Задания на весь день");
				// The Russian branch adds exactly the same keys as the Japanese branch in all four
				// tables, so a key found for one of these locales is also found for the other.
				htGetStr.Add(@"About...", @"О компоненте...");
				htGetStr.Add(@"Actions", @"Действия");
				htGetStr.Add(@"Change Color Scheme", @"Поменять цветовую схему");
				htGetStr.Add(@"Culture", @"Культура");
				htGetStr.Add(@"Data Format", @"Формат даты");
				htGetStr.Add(@"Date Format Description", @"Описание формата даты");
				htGetStr.Add(@"Display Work Time Only", @"Показывать только рабочее время");
				htGetStr.Add(@"Edit Options", @"Опции редактирования");
				htGetStr.Add(@"Properties", @"Свойства");
				htGetStr.Add(@"Please fill all required data source mappings", @"Заполните связи правильно.");
				htGetStr.Add(@"Please fill the data source mappings for Id/Index property", @"Заполните связи для Id или Index свойств");
				htGetStr.Add(@"Set DataStorage properties", @"Установить свойства DataStorage");
				htGetStr.Add(@"Show Appointment ToolTip", @"Показывать подсказки для заданий.");
				htGetStr.Add(@"Show Reminder Form", @"Показывать напоминания");
				htGetStr.Add(@"Show Status Bar", @"Показывать страку статуса");
				htGetStr.Add(@"Show Navigation Bar", @"Показывать навигационную панель");
				htGetStr.Add(@"Sample", @"Пример");
				htGetStr.Add(@"Status Demo String", @"Статусная строка(Демо)");
				htGetStr.Add(@"Title Text", @"Текст заголовка");
				htGetStr.Add(@"View Type", @"Вид");
				htGetStr.Add(@"Appointment Storage", @"Хранилище заданий");
				htGetStr.Add(@"Category Storage", @"Хранилище категорий");
				htGetStr.Add(@"Contact Storage", @"Хранилище контактов");
				htGetStr.Add(@"Label Storage", @"Хранилище меток");
				htGetStr.Add(@"Resource Storage", @"Хранилище ресурсов");
				htGetStr.Add(@"Status Storage", @"Хранилище статусов");				
				htGetStr.Add(@"<New data source...>", @"<Новый источник данных...>");
				htGetStr.Add(@"(None)", @"(Пусто)");
				htGetStr.Add(@"* Required items.", @"* Обязательные поля.");

				htGetStr.Add(@"Unbound mode", @"Непривязанный режим");


				// Same category keys as the Japanese branch, including both the British and
				// American spellings of Behaviour.
				htCat.Add("Action", "Действие");
				htCat.Add("Appearance", "Появление");
				htCat.Add("Behaviour", "Поведение");
				htCat.Add("Behavior", "Поведение");
				htCat.Add("Client Side Events", "Клиентские события");
				htCat.Add("Events", "События");
				htCat.Add("Info", "Информация");
				htCat.Add("Layout", "Расположение");
				htCat.Add("Style", "Стиль");
				htCat.Add("Misc", "Разное");
				htCat.Add("Data", "Данные");
				htCat.Add("Styles", "Стили");
				htCat.Add("Default Properties", "Свойства по умолчанию");
				htCat.Add("Databindings", "Привязка к данным");



				// The placeholder indices {0} to {4} are kept here too, with their English names
				// left in the text, so the format arguments line up as in the English version.
				htDesc.Add("C1WebSchedule.AppointmentText", "Формат текста во встрече. {0} = Start, {1} = End, {2} = Subject, {3} = Location, {4} = Icons.");
				htDesc.Add("C1WebSchedule.AutoPostBack", "Автоматически постит форму если данные изменены.");
				htDesc.Add("C1WebSchedule.BeforeAppointmentCreate", "Событие происходит до создания нового задания.");
				htDesc.Add("C1WebSchedule.BeforeAppointmentDelete", "Событие происходит до удаления задания.");
				htDesc.Add("C1WebSchedule.BeforeAppointmentUpdate", "Событие происходит до обновления задания.");
				htDesc.Add("C1WebSchedule.BeforeViewChange", "Событие происходит перед сменой вида.");
				htDesc.Add("C1WebSchedule.CalendarInfo", "CalendarInfo содержит в себе информацию относящуюся к датам.");
				htDesc.Add("C1WebSchedule.ColorScheme", "Цветовая схема C1WebSchedule.");
				htDesc.Add("C1WebSchedule.ClientObjectID", "ID клиентского объекта.");
				htDesc.Add("C1WebSchedule.Culture", "Информация о культуре.");
				htDesc.Add("C1WebSchedule.DataFilePath", "Путь к файлу для сохранения данных планировщика(если он не привязан к базе данных).");
				htDesc.Add("C1WebSchedule.DataStorage", "Объект C1WebScheduleStorage.");
				htDesc.Add("C1WebSchedule.DisabledColor", "Цвет который будет использоваться когда контрол выключен.");
				htDesc.Add("C1WebSchedule.EditOptions", "Действия разрешенные пользователю.");
				htDesc.Add("C1WebSchedule.EnableCallback", "Определяет что использовать - Callback'и или Postback'и.");
				htDesc.Add("C1WebSchedule.Height", "Высота контрола.");
				htDesc.Add("C1WebSchedule.OnClientBeforeAppointmentCreate", "Событие происходит на клиентской стороне до создания нового задания.");
				htDesc.Add("C1WebSchedule.OnClientBeforeAppointmentDelete", "Событие происходит на клиентской стороне до удаления задания.");
				htDesc.Add("C1WebSchedule.OnClientBeforeAppointmentUpdate", "Событие происходит на клиентской стороне до обновления задания.");
				htDesc.Add("C1WebSchedule.OnClientBeforeViewChange", "Событие происходит на клиентской стороне до смены вида.");
				htDesc.Add("C1WebSchedule.ScheduleTheme", "Стиль планировщика.");
				htDesc.Add("C1WebSchedule.SelectedDate", "Устанавливает выбранную дату.");
				htDesc.Add("C1WebSchedule.SelectedDates", "Коллекция выбранных дней.");
				htDesc.Add("C1WebSchedule.ShowAppointmentToolTip", "Показывать подсказки для заданий.");
				htDesc.Add("C1WebSchedule.ShowReminderForm", "Определяет показывать ли напоминания.");
				htDesc.Add("C1WebSchedule.ShowWorkTimeOnly", "Показывать только рабочее время в Day View.");
				htDesc.Add("C1WebSchedule.ShowStatusBar", "Показывать строку статуса внизу планировщика.");
				htDesc.Add("C1WebSchedule.ShowNavigationBar", "Показывать навигационную панель вверху.");
				htDesc.Add("C1WebSchedule.ShowNavigationButtons", "Показывать навигационные кнопки.");
				htDesc.Add("C1WebSchedule.UseDefaultStyle", "Определяет будет ли контрол использовать значения по умолчанию для незаполненных свойств стилей.");
				htDesc.Add("C1WebSchedule.UsedCulture", "CultureInfo объект который используется в C1WebSchedule.");
				// {0} and {1} stay in the same order as in the Japanese and English text.
				htDesc.Add("C1WebSchedule.TitleText", "Текст для навигационной панели. {0} = start date. {1} = end date.");
				htDesc.Add("C1WebSchedule.ViewType", "Тип текущего вида.");
				htDesc.Add("C1WebSchedule.WeekViewStyle", "Определяет как показывать WeekView.");
				htDesc.Add("C1WebSchedule.Width", "Ширина контрола.");
				htDesc.Add("C1WebCalendarInfo.DateFormatString", "Формат строки с датой для диалогов.");
				htDesc.Add("C1WebCalendarInfo.EndDayTime", "Конец рабочего дня.");
				htDesc.Add("C1WebCalendarInfo.StartDayTime", "Начало рабочего дня.");
				htDesc.Add("C1WebCalendarInfo.TimeFormatString", "Формат строки со временем для диалогов.");
				htDesc.Add("C1WebCalendarInfo.WeekStart", "Первый рабочий день.");				


				// Adding strings for C1DateFormatPresetsEditor

				Hashtable cht = new Hashtable();
				// This cht is declared in the Russian block and is independent of the one in the
				// Japanese block; a fresh table is created for each form, as above.
				cht.Add("OK", "OK");
				cht.Add("Cancel", "Отмена");
				cht.Add("Date Format editor", "Редактор формата даты");
				cht.Add("Date Format:", "Формат даты:");
				cht.Add("Preview:", "Предпросмотр:");
				
				htForms.Add("C1DateFormatPresetsEditor", cht);


				// Adding strings for MappingsEditor
				cht = new Hashtable();
				cht.Add("Configure", "Конфигурировать");
				cht.Add("Data Source:", "Источник данных:");
				cht.Add("Data Member:", "Член данных:");
				cht.Add("Mappings", "Привязка");

				htForms.Add("MappingsEditor", cht);


				// Adding strings for DataSourceEditorForm
				cht = new Hashtable();
				cht.Add("OK", "OK");
				cht.Add("Cancel", "Отмена");
				cht.Add("DataSource Editor", "Редактор источника данных");
				
				// The three form tables go in under the same form names as in the Japanese branch.
				htForms.Add("DataSourceEditorForm", cht);				

			}

	} //end of function


	} //end of class StringTables


} //end of namespace C1.Util.Localization
