/*
 * Abstract base for one listed row with fields such as Rumbo, Azimut, Distancia, X and Y;
 * subclasses supply its text through Data and its Handle.
 */
using Autodesk.AutoCAD.DatabaseServices;
using System;

namespace Rendarex.SelneLor.Model
{
    public abstract class BasicRow
    {
        public int NumOfDecimals;
        public bool UseAzimuth;
        public string Rumbo;
        public string Azimut;
        public double Distancia;
        public double X;
        public double Y;
        public Object Parent;

        public abstract string[] Data { get; }
        public abstract Handle Handle { get; }
    }
}
