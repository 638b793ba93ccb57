/*
 * Lets callers outside the assembly reach the fallback repository of a resistance repository,
 * which is otherwise only exposed through the internal Hit2ResistanceRepository type.
 */
using System;
using FentaVan.Extensions;
using HIT.Data.Elements.Poco;

namespace HIT.Data.Conversation.Repository
{
    /// <summary>
    /// Helferklasse für Repositories
    /// </summary>
    public static class  PocoRepositoryExtensions
    {
        /// <summary>
        /// Gibt das Fallback-Repository zurück, falls vorhanden.
        /// </summary>
        /// <param name="repository">Repository</param>
        /// <returns>Fallback-Repository</returns>
        public static AbstractPocoRepository<Hit2Resistance> GetFallbackRepository(this AbstractPocoRepository<Hit2Resistance> repository)
        {
            repository.ThrowIfNull("repository");

            // Any other repository type is rejected with an ArgumentException.
            if (typeof(Hit2ResistanceRepository).IsAssignableFrom(repository.GetType()))
            {
                return ((Hit2ResistanceRepository) repository).FallbackRepository;
            }

            throw new ArgumentException("Hit2ResistanceRepository erforderlich.");
        }
    }
}
