CREATE TABLE Pacientes (Paciente TEXT, NombreMedicion TEXT, FechaRecepcion TEXT, Column1 DATE, VALOR REAL);
CREATE TABLE LaTablaDeLosOperaciones (DateIn TEXT, DateOut TEXT);
