using System;

namespace HIT.Data.Conversation.ResistanceQuadrants
{
    /// <summary>
    /// Klasse die die Parameter für das tool enthällt
    /// </summary>
    public class ConversationCoreSettings
    {
        /// <summary>
        /// Callback Funktion die aufgerufen wird um einen Log Text einzutragen (i.e. label)
        /// </summary>
        public Action<String> TaskLogCallBack;
        /// <summary>
        /// Callback Funktion die aufgerufen wird um den Status einzutragen (i.e. Progress bar)
        /// </summary>
        public Action<Int32> ProgressLogCallBack;

        /// <summary>
        /// Flag welches kontrolliert ob das Tool sich nach dem Tun beendet oder nicht
        /// </summary>
        public bool CloseAfterTask;
    }
}
