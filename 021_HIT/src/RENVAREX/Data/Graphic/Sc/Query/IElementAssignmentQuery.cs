/*
 * Maps an element name to its assigned tension, shear, pressure or stirrup bar name.
 */
using System;

namespace RENVAREX.Data.Graphic.Sc.Query
{
    internal interface IElementAssignmentQuery
    {
        String GetTensionbarName(String scElementName);

        String GetShearbarName(String scElementName);

        String GetPressurebarName(String scElementName);

        String GetStirrupbarName(String scElementName);
    }
}
