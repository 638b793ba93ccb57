/*
 * Lists the element kinds an ElementAssignment row can carry, with None as the zero value.
 */
namespace RENVAREX.Data.Models.Graphic.Sc
{
    public enum ElementAssignmentType
    {
        None,
        AnchorHead,
        SteeringWires,
        PressureCompensationPlate,
        TensionBar,
        Disk,
        Nut
    }
}
