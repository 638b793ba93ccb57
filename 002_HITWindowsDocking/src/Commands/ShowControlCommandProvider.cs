using System;
using System.Collections.Generic;
using HIT.Windows.Docking.Commands.Show;
using HIT.Windows.Docking.Controllers;
using Telerik.WinControls.UI.Docking;

namespace HIT.Windows.Docking.Commands
{
	/// <summary>
	/// Eine Klasse, die die <see cref="ShowControlCommand"/>-Instanzen erzeugt und (lazy) liefert.
	/// </summary>
	public sealed class ShowControlCommandProvider
	{
		private readonly Lazy<IEnumerable<ShowControlCommand>> m_commands;

		/// <summary>
        /// Initialisiert eine neue Instanz mit den angegebenen Parametern.
        /// </summary>
        /// <param name="radDock">Das zu verwendende <see cref="RadDock"/>-Object.</param>
		/// <param name="layoutController">Der <see cref="LayoutController"/>, aus dem i.d.R. gesteuert wird.</param> 
        /// <exception cref="System.ArgumentNullException">Wenn <paramref name="radDock"/> oder <paramref name="layoutController"/> gleich null ist.</exception>
		public ShowControlCommandProvider(RadDock radDock, LayoutController layoutController)
		{
            if (radDock == null) { throw new ArgumentNullException(nameof(radDock)); }
            if (layoutController == null) { throw new ArgumentNullException(nameof(layoutController)); }

			// The commands are built on the first Commands access, so the layout controller's
			// forms are read at that point, not here.
			m_commands = new Lazy<IEnumerable<ShowControlCommand>>(() => { return createCommands(radDock, layoutController); });
		}

        /// <summary>
        /// Liefert die als Collection vorliegenden Commands.
        /// </summary>
        /// <value>Die Commands.</value>
		public IEnumerable<ShowControlCommand> Commands
		{
			// Returns the same list instance on every access.
			get { return m_commands.Value; }
		}

		/// <summary>
		/// Creates one command per form, ordered by property name. ProjectExplorer is null outside
		/// FEME mode, so its command then carries a null control.
		/// </summary>
		private IEnumerable<ShowControlCommand> createCommands(RadDock radDock, LayoutController layoutControllers)
		{            
            return new List<ShowControlCommand>()
                   {
					   new ShowControlCommand(radDock, layoutControllers.Elements),
					   new ShowControlCommand(radDock, layoutControllers.InputComponent),
					   new ShowControlCommand(radDock, layoutControllers.InputPosition),
					   new ShowControlCommand(radDock, layoutControllers.InputProject),
					   new ShowControlCommand(radDock, layoutControllers.Positions),
					   new ShowControlCommand(radDock, layoutControllers.ProjectExplorer),
					   new ShowControlCommand(radDock, layoutControllers.Results),
					   new ShowControlCommand(radDock, layoutControllers.Validation),
					   new ShowControlCommand(radDock, layoutControllers.View2D),
					   new ShowControlCommand(radDock, layoutControllers.View3D),
					   new ShowControlCommand(radDock, layoutControllers.ViewFem),
                   };
		}
	}
}
