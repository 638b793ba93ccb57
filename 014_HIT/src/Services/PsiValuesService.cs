/*
 * Supplies tables that map insulation thickness (120 to 300 in steps of 20) to psi values, for two
 * kinds of element. For an IHit2DataElement, a name is built from the element's properties and
 * looked up in fixed tables filled by the constructor. For an IHit2Element, a new OLE DB
 * connection is opened to an Access database file. For each thickness, a cubic in the element's
 * thermal conductivity is evaluated, with coefficients that are themselves polynomials in
 * thickness whose factors come from a stored query. getPsiValue relies on the shared conn field
 * being opened first by that method.
 */
using SellaVia.Common;
using SellaVia.Services;
using HIT.Contract;
using System;
using System.Collections.Generic;
using System.ComponentModel.Composition;
using System.Data;
using JetOleDb;
using System.Linq;
using System.IO;

namespace HIT.Services
{
    internal class PsiValuesService : IPsiValuesService, IService, IDelayLoadService
    {
        #region members
        /// <summary>
        /// Set by OnContainerLoadFinished and null until the container calls it.
        /// </summary>
        private IServiceProvider m_serviceProvider;
        /// <summary>
        /// Each IHit2Element call assigns a new connection here, opens it and closes it before
        /// returning; getPsiValue queries through it.
        /// </summary>
        protected OleDbConnection conn;
        /// <summary>
        /// Maps an element name to a table from thickness to psi value; filled once by the
        /// constructor and only read afterwards.
        /// </summary>
        private Dictionary<string, Dictionary<double, double>> psiValues = new Dictionary<string, Dictionary<double, double>>();

        #endregion

        #region ctors

        /// <summary>
        /// Dictionary.Add throws on a duplicate key, so each name, and each thickness within a
        /// table, may appear only once.
        /// </summary>
        public PsiValuesService()
        {
            Dictionary<double, double> insuTh_psiValues = new Dictionary<double, double>();
            insuTh_psiValues.Add(120, 0.140d);
            insuTh_psiValues.Add(140, 0.147d);
            insuTh_psiValues.Add(160, 0.153d);
            insuTh_psiValues.Add(180, 0.158d);
            insuTh_psiValues.Add(200, 0.162d);
            insuTh_psiValues.Add(220, 0.166d);
            insuTh_psiValues.Add(240, 0.169d);
            insuTh_psiValues.Add(260, 0.171d);
            insuTh_psiValues.Add(280, 0.174d);
            insuTh_psiValues.Add(300, 0.176d);
            // Must match the key GetPSIValues builds: Prefix "HIT", MainType "MVX", Tensionbars 8,
            // CompoundShearBrackets 5, Height 160 and Length 1000 give exactly this string.
            this.psiValues.Add("HIT-SP MVX-0805-16-100", insuTh_psiValues);

            // A fresh instance is needed because the previous table is stored by reference and
            // would otherwise be changed.
            insuTh_psiValues = new Dictionary<double, double>();
            insuTh_psiValues.Add(120, 0.146d);
            insuTh_psiValues.Add(140, 0.152d);
            insuTh_psiValues.Add(160, 0.158d);
            insuTh_psiValues.Add(180, 0.163d);
            insuTh_psiValues.Add(200, 0.167d);
            insuTh_psiValues.Add(220, 0.171d);
            insuTh_psiValues.Add(240, 0.174d);
            insuTh_psiValues.Add(260, 0.176d);
            insuTh_psiValues.Add(280, 0.178d);
            insuTh_psiValues.Add(300, 0.180d);
            this.psiValues.Add("HIT-SP MVX-0905-16-100", insuTh_psiValues);

            insuTh_psiValues = new Dictionary<double, double>();
            insuTh_psiValues.Add(120, 0.167d);
            insuTh_psiValues.Add(140, 0.174d);
            insuTh_psiValues.Add(160, 0.179d);
            insuTh_psiValues.Add(180, 0.184d);
            insuTh_psiValues.Add(200, 0.188d);
            insuTh_psiValues.Add(220, 0.191d);
            insuTh_psiValues.Add(240, 0.193d);
            insuTh_psiValues.Add(260, 0.196d);
            insuTh_psiValues.Add(280, 0.197d);
            insuTh_psiValues.Add(300, 0.199d);
            this.psiValues.Add("HIT-SP MVX-0508-16-100", insuTh_psiValues);
        }

        #endregion

        #region IService-Members

        string IService.Name
        {
            // Returns the runtime type's full name, so a derived type reports its own name.
            get { return this.GetType().FullName; }
        }

        #endregion

        #region IDelayLoadService-Members

        public void OnContainerLoadFinished(IServiceProvider container)
        {
            this.m_serviceProvider = container;
        }
        #endregion

        /// <summary>
        /// {2:00} and {3:00} pad to two digits (8 and 5 become "0805"), while Height/10 uses
        /// default formatting, so 165 gives "16.5". An unknown name throws KeyNotFoundException,
        /// and the caller receives the stored table itself.
        /// </summary>
        public Dictionary<double, double> GetPSIValues(HIT.Contract.IHit2DataElement hitElement)
        {
            string elementname = string.Format("{0}-SP {1}-{2:00}{3:00}-{4}-{5}", 
                hitElement.Prefix, hitElement.MainType, hitElement.Tensionbars, hitElement.CompoundShearBrackets,
                hitElement.Height / 10d, hitElement.Length / 10d);
            return psiValues[elementname];
        }

        public Dictionary<double, double> GetPSIValues(HIT.Contract.IHit2Element hitElement)
        {
            // The database file lives in a Data subfolder of ProgramProperties.DatabaseDirectory.
            var dbfile = Path.Combine(ProgramProperties.DatabaseDirectory, @"Data", @"HIT - ETA (HIT2).mdb");
            var conString = @"Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + dbfile + ";Jet OLEDB:Database Password=DB_PASSWORD_PLACEHOLDER;";
            conn = new OleDbConnection(conString);

            if (conn.State == System.Data.ConnectionState.Closed)
                conn.Open();

            // These keys fix which thicknesses are evaluated; every zero is overwritten in the
            // loop below.
            Dictionary<double, double> result = new Dictionary<double, double>
            {
                {120,0 },{140,0 },{160,0 },{180,0 },{200,0 },{220,0 },{240,0 },{260,0 },{280,0 },{300,0 }
            };

            // Enumerates a copy of the keys so the loop can write into result while iterating.
            foreach (double insuTh in result.Keys.ToList())
            {
                var p1 = getP1(hitElement, insuTh);
                var p2 = getP2(hitElement, insuTh);
                var p3 = getP3(hitElement, insuTh);
                var p4 = getP4(hitElement, insuTh);
                // psi = λ³·p1 + λ²·p2 + λ·p3 + p4 with λ the thermal conductivity; the four
                // helpers issue 12 queries per thickness, 120 per call.
                var psiValue = Math.Pow(hitElement.BuildingPhysics.ThermalConductivity_Lamda, 3) * p1
                    + Math.Pow(hitElement.BuildingPhysics.ThermalConductivity_Lamda, 2) * p2
                    + hitElement.BuildingPhysics.ThermalConductivity_Lamda * p3 +  p4;
                result[insuTh] = psiValue;
            }


            // Closes the connection opened above before the ten filled values are returned.
            conn.Close();
            return result;
        }

        /// <summary>
        /// Uses only the Q4 factor, so p1 is the same for every thickness.
        /// </summary>
        private double getP1(IHit2Element hitElement, double insulationThickness)
        {
            return getPsiValue(hitElement, "P1", "Q4");
        }

        private double getP2(IHit2Element hitElement, double insulationThickness)
        {
            var p2_q1 = getPsiValue(hitElement, "P2", "Q1");
            var p2_q2 = getPsiValue(hitElement, "P2", "Q2");
            var p2_q3 = getPsiValue(hitElement, "P2", "Q3");
            var p2_q4 = getPsiValue(hitElement, "P2", "Q4");

            // The powers of ten scale the thickness terms; at t = 200, t³·1e-9 = 0.008, t²·1e-5 =
            // 0.4 and t·1e-3 = 0.2.
            return p2_q1 * Math.Pow(10, -9) * Math.Pow(insulationThickness, 3) 
                + p2_q2 * Math.Pow(10, -5) * Math.Pow(insulationThickness, 2)
                + p2_q3 * Math.Pow(10, -3) * insulationThickness
                + p2_q4;
        }

        private double getP3(IHit2Element hitElement, double insulationThickness)
        {
            // With no Q1 factor, p3 is only quadratic in thickness.
            var p3_q2 = getPsiValue(hitElement, "P3", "Q2");
            var p3_q3 = getPsiValue(hitElement, "P3", "Q3");
            var p3_q4 = getPsiValue(hitElement, "P3", "Q4");

            return p3_q2 * Math.Pow(10, -5) * Math.Pow(insulationThickness, 2)
                + p3_q3 * Math.Pow(10, -3) * insulationThickness
                + p3_q4;
        }

        private double getP4(IHit2Element hitElement, double insulationThickness)
        {
            var p4_q1 = getPsiValue(hitElement, "P4", "Q1");
            var p4_q2 = getPsiValue(hitElement, "P4", "Q2");
            var p4_q3 = getPsiValue(hitElement, "P4", "Q3");
            var p4_q4 = getPsiValue(hitElement, "P4", "Q4");

            // Same cubic shape and scaling as getP2.
            return p4_q1 * Math.Pow(10, -9) * Math.Pow(insulationThickness, 3) 
                + p4_q2 * Math.Pow(10, -5) * Math.Pow(insulationThickness, 2)
                + p4_q3 * Math.Pow(10, -3) * insulationThickness
                + p4_q4;
        }


        /// <summary>
        /// Runs the stored query qryPSIValues on conn, which must already be open. OLE DB binds
        /// parameters by position, so the order of AddWithValue calls must match the query.
        /// </summary>
        private double getPsiValue(IHit2Element hitElement ,string part, string quart)
        {
            var comm = new OleDbCommand("qryPSIValues", conn);
            comm.CommandType = System.Data.CommandType.StoredProcedure;
            comm.Parameters.AddWithValue("@Part", part);
            comm.Parameters.AddWithValue("@Quart", quart);
            // Casts to IHitElement to reach h; an element not implementing it throws
            // InvalidCastException.
            comm.Parameters.AddWithValue("@Height", ((IHitElement)hitElement).h / 10d);
            comm.Parameters.AddWithValue("@InsulatingWidthName", hitElement.Data.InsulatingWidth.ToString());

            var ad = new OleDbDataAdapter(comm);
            var dt = new DataTable();
            ad.Fill(dt);
            // An empty result yields 0, which drops that term from the polynomial; the cast below
            // throws if the first column is DBNull or not a double.
            double result = 0;
            if(dt.Rows.Count > 0 && dt.Rows[0].ItemArray.Count() > 0)
            {
                result = (double)dt.Rows[0][0];
            }
            return result;
        }
    }

    /// <summary>
    /// Each CreateService call returns a new instance whose constructor rebuilds the fixed tables.
    /// </summary>
    public class PsiValuesServiceFactory : IServiceFactory
    {
        #region IServiceFactory-Members

        public IService CreateService()
        {
            return new PsiValuesService();
        }

        #endregion

    }
}
