/*
 * Holds one repository per element POCO type in a ServiceContainer, keyed by repository type.
 * Every repository shares the one connection passed in. The diameter, height and resistance
 * repositories also receive this context itself.
 */
using System.Data.Common;
using System.ComponentModel.Design;
using HIT.Contract;
using HIT.Data.Elements.Poco;
using HIT.Data.Conversation.Repository;
using FentaVan.Extensions;

namespace HIT.Data.Conversation
{
	public class PocoContext
	{
		private readonly ServiceContainer m_repositoryContainer;
		
		private PocoContext()
		{
			m_repositoryContainer = new ServiceContainer();
		}
		
		public PocoContext(DbConnection connection) : this()
		{
			RegisterRepository<Hit2Properties>(new Hit2PropertiesRepository(connection));
			RegisterRepository<Hit2Diameter>(new Hit2DiameterRepository(connection, this));
			RegisterRepository<Hit2Height>(new Hit2HeightRepository(connection, this));
			RegisterRepository<Hit2Resistance>(new Hit2ResistanceRepository(connection, this));
		}

		public IRepository<T> GetRepository<T>()
		{
			return m_repositoryContainer.GetService<IRepository<T>>();
		}

		public AbstractPocoRepository<T> GetPocoRepository<T>() where T : AbstractPocoBase, new()
		{
			return m_repositoryContainer.GetService<AbstractPocoRepository<T>>();
		}

		/// <summary>
		/// Registers the same instance under both AbstractPocoRepository&lt;T&gt; and
		/// IRepository&lt;T&gt;, so GetRepository and GetPocoRepository return one object.
		/// Registering a type twice makes AddService throw.
		/// </summary>
		protected void RegisterRepository<T>(AbstractPocoRepository<T> repository) where T : AbstractPocoBase, new()
		{
			m_repositoryContainer.AddService<AbstractPocoRepository<T>>(repository);
			m_repositoryContainer.AddService<IRepository<T>>(repository);
		}
	}
}
