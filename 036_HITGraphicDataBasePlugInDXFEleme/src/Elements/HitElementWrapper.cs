using HIT.Contract;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Elements
{
    /// <summary>
    /// ModelBinding für ein Hit-Element.
    /// </summary>
    internal sealed class HitElementWrapper : IHitElementWrapper
    {
        /// <summary>
        /// Eindeutige Bezeichnung in der Datenbank.
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// DTO.
        /// </summary>
        public IHitElement Contract { get; internal set; }

        /// <summary>
        /// Initialisiert eine neue Instanz der <see cref="HitElementWrapper"/> Klasse.
        /// </summary>
        public HitElementWrapper() {
        }

        /// <summary>
        /// Erstellt eine Instanz auf <see cref="HitElementWrapper"/> zu einem <see cref="IHitElement"/>.
        /// </summary>
        /// <param name="contract">
        /// DTO
        /// </param>
        /// <returns>
        /// Instanz auf <see cref="HitElementWrapper"/>.
        /// </returns>
        public static HitElementWrapper Create(IHitElement contract) {
            // Contract is set even when it is null.
            var createObject = new HitElementWrapper {
                Contract = contract
            };

            // With a null contract, Name stays null.
            if (!ReferenceEquals(contract, null)) {
                createObject.Name = contract.Type;
            }
            return createObject;
        }

        /// <summary>
        /// Erstellt eine Instanz auf <see cref="HitElementWrapper"/> zu einem <see cref="IHitElement"/>
        /// </summary>
        /// <param name="name">
        /// Bezeichnung des Hit-Elements
        /// </param>
        /// <param name="contract">
        /// DTO
        /// </param>
        /// <returns>
        /// Instanz auf <see cref="HitElementWrapper"/>.
        /// </returns>
        public static HitElementWrapper Create(string name, IHitElement contract) {
            // The given name is used as it is and is not checked against contract.Type.
            var createObject = new HitElementWrapper {
                Name = name,
                Contract = contract
            };
            return createObject;
        }
    }
}
