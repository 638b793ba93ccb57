/*
 * Runs one ConversationCore conversion per file name on the task pool and keeps the latest task
 * for each file in Tasks.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Threading.Tasks;

namespace HIT.Data.Conversation.ResistanceQuadrants
{
	public class ResistanceConverter
	{
		private readonly Dictionary<String, Task> m_tasks;

		public ResistanceConverter()
		{
			m_tasks = new Dictionary<String, Task>();
		}

		public Dictionary<String, Task> Tasks
		{
			get { return m_tasks; }
		}

		public void Start(String fileName)
		{
			// A task in Running state blocks a restart. An entry in any other state is removed and
			// replaced.
			if (Tasks.ContainsKey(fileName) == true)
			{
				if (Tasks[fileName].Status == TaskStatus.Running)
				{
					throw new InvalidOperationException();
				}
				Tasks.Remove(fileName);
			}
			// The default token can never be cancelled, so the cancellation checks in
			// ConversationCore.Start never stop these runs.
			var token = default(CancellationToken);
			Tasks.Add(fileName, Task.Factory.StartNew(parameter => { new ConversationCore((String)parameter).Start(token); }, fileName, token));
		}
	}
}
