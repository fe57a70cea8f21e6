/*
 * Enumerations for the map control. selectMode.Border has PAINT's value, so it names the same mode
 * and is not a separate one.
 */
namespace MapControl
{
    public enum WeatherType { NO_LAYER, SUNNY, FAIR, POOR, INCLEMENT }
    public enum DisplayLayer { TYPE, PRESSURE, TEMPERATURE, WIND, CUMBASE, CUMDENSITY, CUMSIZE, HASTOWERC, HASSHOWER, FOGEND, FOGZ }
    public enum selectMode { PAINT, MARQUEE, PAN, Border = PAINT }
    public enum RenderType { ONPAINT, IMAGE }
}
