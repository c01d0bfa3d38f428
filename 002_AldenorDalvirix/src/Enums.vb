''' <summary>
''' Integer-backed enumerations for actuators, schedules, units, part selection, region, language
''' and valve application; every one keeps 0 for Unknown or None, so an unset field reads as that
''' member.
''' </summary>
Public Enum ActuatorControl As Integer
	Unknown = 0
	OnOff = 1
	Modulating = 2
End Enum

''' <summary>
''' The members are distinct powers of two, so several tables can be OR-ed into one Integer and
''' tested with And.
''' </summary>
Public Enum ScheduleTableName As Integer
	Unknown = 0
	Water = 1
	Steam = 2
	PressureIndependent = 4
	DamperActuator = 8
       Retrofit = 16
End Enum
   Public Enum ScheduleColumnSets As Integer
       None = 0
       Technical = 1
       Ordering = 2
       Custom = 4
   End Enum

Public Enum DalvirixFlowUnit As Integer
	Unknown = 0
	GPM = 1
	m3h = 2
	ls = 3
End Enum
Public Enum DalvirixPressureUnit As Integer
	Unknown = 0
	psi = 1
	kPa = 2
	bar = 3
End Enum
   Public Enum DalvirixPartSelectionType As Integer
       Unknown = 0
       WaterAssembly = 1
       DamperActuator = 2
       RetroFit = 3
   End Enum
''' <summary>
''' ValveTable writes CInt of this value into its SQL, where it is compared with the ValveBodies
''' Region column.
''' </summary>
Public Enum DalvirixRegion As Integer
	Unknown = 0
	AM = 1
	EU = 2
End Enum

Public Enum DalvirixLanguage As Integer
	Unknown = 0
	EN = 1
	DE = 2
End Enum

   Public Enum ValveApplicationMode As Integer
       Unknown = 0
       Water = 1
       Steam = 2
       PressureIndependent = 4
   End Enum
   Public Enum ValveMedium As Integer
       Unknown = 0
       Water = 1
       Steam = 2
   End Enum
