/*
 * Builds a link to a 3D CAD model page for an insulating element described by an IHit2DataElement.
 * IsValid accepts only the five main types mv, mvx, zvx, zdx and dd, compared case-insensitively
 * through ToLower. These are exactly the cases that GetVarset has dimension branches for. GetUrl
 * builds the path from the insulating width and main type, adds an info query that names a project
 * file, and appends the varset string that GetVarset builds from the element's dimensions.
 */
using HIT.Contract;
using System;
using System.Text;

namespace HIT.PartCommunity
{
    class PartCommunityLinkFactory
    {
        public bool IsValid(IHit2DataElement dataElement)
        {
            if (dataElement == null)
            {
                return false;
            }

            switch(dataElement.MainType.ToLower())
            {
                case "mv":
                case "mvx":
                case "zvx":
                case "zdx":
                case "dd":
                    return true;
                default:
                    return false;
            }
        }

        public string GetUrl(IHit2DataElement dataElement)
        {
            var urlBuilder = new StringBuilder("https://dalnono.partcommunity.com/3d-cad-models/");

            var type = dataElement.InsulatingWidth.ToString().ToLower();
            // Only the HP width maps to the high_performance folder; every other EInsulatingWidth
            // value falls through to superior_performance.
            var perDir = dataElement.InsulatingWidth == EInsulatingWidth.HP ? "high_performance" : "superior_performance";
            var mainType = dataElement.MainType.ToLower();

            // Type and main type appear twice in the path, for example width HIT80 and type MV
            // give "hit-hit80-mv-dalnono-isoelement-hit-hit80-mv-dalnono".
            urlBuilder.AppendFormat("hit-{0}-{1}-dalnono-isoelement-hit-{0}-{1}-dalnono", type, mainType);
            // The info parameter uses the same lowercase main type and width as the path, but in
            // type-then-width order, for example hit_mv_hit80_asmtab.prj.
            urlBuilder.AppendFormat("?info=dalnono/bewehrungssysteme/iso_elemente/{0}/hit_{1}_{2}_asmtab.prj", perDir, mainType, type);
            urlBuilder.AppendFormat("&varset={0}", GetVarset(dataElement));


            return urlBuilder.ToString();
        } 

        string GetVarset(IHit2DataElement dataElement)
        {
            // Produces a comma-separated list of {key=value} pairs; the doubled braces in the
            // format strings emit literal braces. For main type mv with Length 1000, Height 200,
            // Tensionbars 8, CompoundShearBrackets 2 and ConcreteCover 30, the result is
            // {B=1000},{H=200},{NN=8},{XX=2},{CC=30}.
            var varsetBuilder = new StringBuilder();
            varsetBuilder.AppendFormat("{{{0}={1}}}", "B", dataElement.Length);
            varsetBuilder.AppendFormat(",{{{0}={1}}}", "H", dataElement.Height);

            // Main types outside these five cases add nothing here, which leaves only B, H and CC
            // in the result.
            switch (dataElement.MainType.ToLower())
            {
                case "mv":
                case "mvx":
                    varsetBuilder.AppendFormat(",{{{0}={1}}}", "NN", dataElement.Tensionbars);
                    varsetBuilder.AppendFormat(",{{{0}={1}}}", "XX", dataElement.CompoundShearBrackets);
                    break;
                case "zvx":
                case "zdx":
                    varsetBuilder.AppendFormat(",{{{0}={1}}}", "VV", dataElement.Shearbars);
                    varsetBuilder.AppendFormat(",{{{0}={1}}}", "XX", dataElement.CompoundShearBrackets);
                    varsetBuilder.AppendFormat(",{{{0}={1}}}", "QS", dataElement.ShearbarDiameter);
                    break;
                case "dd":
                    varsetBuilder.AppendFormat(",{{{0}={1}}}", "VV", dataElement.Shearbars);
                    varsetBuilder.AppendFormat(",{{{0}={1}}}", "XX", dataElement.CompoundShearBrackets);
                    varsetBuilder.AppendFormat(",{{{0}={1}}}", "QS", dataElement.ShearbarDiameter);
                    break;
            }
            
            varsetBuilder.AppendFormat(",{{{0}={1}}}", "CC", dataElement.ConcreteCover);

            return varsetBuilder.ToString();
        }
    }
}
