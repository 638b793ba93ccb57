using System;

namespace HIT.Data.Conversation.ResistanceQuadrants
{
    /// <summary>
    /// Struct für ein Resistance Quadrant
    /// </summary>
    public struct QuadrantData
    {
        /// <summary>
        /// Id des Elements
        /// </summary>
        public int ElementId;
        /// <summary>
        /// Quadrantennummer
        /// </summary>
        public int QuadrantNr;
        /// <summary>
        /// First Moment
        /// </summary>
        public Double M1;
        /// <summary>
        /// Second Moment
        /// </summary>
        public Double M2;
        /// <summary>
        /// V1
        /// </summary>
        public Double V1;
        /// <summary>
        /// V2
        /// </summary>
        public Double V2;
    }
}
