/*
 * Builds an AlprPlate for a given plate reader from a stored Plate, copying its recognition and
 * vehicle fields and turning its DateTime values into millisecond counts.
 */
using System.Linq;
using SyriRen;

namespace Pelrarix.plugin.HelixServer.Services.Plates
{
    public static class PlateMapper
    {
        public static AlprPlate ToAlprPlate( this Plate plate, int plateReaderId )
        {
            // The constructor gets TakenOn in milliseconds with no time-zone change: a tick is 100
            // ns, so 10000 ticks make 1 ms and 25,000,000 ticks give 2500. Count() counts the
            // characters of PlateNumber, so "AB123CD" gives 7. A null PlateNumber throws here.
            var alprPlate =  new AlprPlate( plate.TakenOn.Ticks / 10000L )
                                     {
                                         AlprId = plateReaderId,
                                         AvgDigitsHeight = plate.AvgDigitsHeight,
                                         GlobalConfidence = plate.Confidence,
                                         ImageOcr = null,         // Deliver with the native plug-in using path
                                         ImageEnvironment = null, // Deliver with the native plug-in using path
                                         MultiplateRate = plate.MultiplateRate,
                                         NumCharacters = plate.PlateNumber.Count(),
                                         PlateCountry = plate.Country,
                                         PlateNumber = plate.PlateNumber,
                                         ProcessingTimeOCR = plate.ProcessingTimeOCR,
                                         Signaled = plate.Signaled
                                     };

            // Unlike the constructor value, TimeStamp is taken after ToLocalTime. For a UTC
            // TakenOn the two differ by the local offset, and an Unspecified kind is treated as
            // UTC.
            alprPlate.TimeStamp = plate.TakenOn.ToLocalTime().Ticks / 10000L;
            // The cast keeps the numeric value, so the two direction enums must give the same
            // meaning to each number.
            alprPlate.VehicleDirection = (TypeVehicleDirection)plate.Direction;
            alprPlate.VehicleSpeed = plate.Speed;
            alprPlate.VehicleMake = plate.VehicleMaker;
            alprPlate.VehicleModel = plate.VehicleModel;
            alprPlate.VehicleColor = plate.VehicleColor;

            return alprPlate;
        }
    }
}
