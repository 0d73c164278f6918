-- Tables the DUI import dialogs read and write (MariaDB, database rpes,
-- lower_case_table_names=1). Only the columns the code needs.

-- Faculty settings: a single row.
CREATE TABLE facultad (
  parcialesxmateria SMALLINT NOT NULL,
  -- Materias.clave_carrera_materia that marks the English subjects.
  clave_carrera_ingles VARCHAR(3) NOT NULL
);

-- School years that may appear in the kardex and the schedule ('YYYY-YYYY').
CREATE TABLE Ciclos_escolares (
  clave_ciclo_escolar VARCHAR(9) NOT NULL PRIMARY KEY
);

-- Teachers by RPE. RPE 0 is the "Temporal Desconocido" teacher used for unknown RPEs.
CREATE TABLE Profesores (
  rpe_profesor INT NOT NULL PRIMARY KEY,
  nombre VARCHAR(120) NOT NULL
);

CREATE TABLE Alumnos (
  clave_unica INT NOT NULL PRIMARY KEY,
  nombre VARCHAR(60) NOT NULL,
  apellido_paterno VARCHAR(60) NOT NULL,
  apellido_materno VARCHAR(60) NOT NULL DEFAULT ''
);

-- grado: 'L' licenciatura, 'T' técnico, other letters for other grades.
CREATE TABLE Carreras (
  clave_carrera VARCHAR(3) NOT NULL PRIMARY KEY,
  Nombrecarrera VARCHAR(120) NOT NULL,
  grado CHAR(1) NOT NULL
);

-- Each student's career/plan history: one row for every career/plan the student
-- entered, starting in term ciclo/periodo. activo = 1 marks the current one.
CREATE TABLE Alumnos_Carreras (
  clave_unica INT NOT NULL,
  clave_carrera VARCHAR(3) NOT NULL,
  clave_plan_estudios INT NOT NULL,
  generacion SMALLINT NOT NULL,
  ciclo VARCHAR(9) NOT NULL,
  periodo CHAR(2) NOT NULL,
  tipo_ingreso VARCHAR(3) NOT NULL DEFAULT '',
  activo SMALLINT NOT NULL DEFAULT 0,
  PRIMARY KEY (clave_unica, ciclo, periodo)
);

-- Subject equivalences within a career: subject clave_materia_plan of plan
-- clave_plan_estudios equals subject clave_materia_revalidacion of plan
-- clave_plan_revalidacion.
CREATE TABLE Revalidaciones_Materias (
  clave_carrera VARCHAR(3) NOT NULL,
  clave_plan_estudios INT NOT NULL,
  clave_materia_plan INT NOT NULL,
  clave_plan_revalidacion INT NOT NULL,
  clave_materia_revalidacion INT NOT NULL
);

-- clave_carrera_materia: the career that owns the subject.
CREATE TABLE Materias (
  clave_materia INT NOT NULL PRIMARY KEY,
  nombre VARCHAR(120) NOT NULL,
  clave_carrera_materia VARCHAR(3) NOT NULL
);

-- The students' kardex: one row per subject, term and exam.
CREATE TABLE Kardex (
  clave_unica INT NOT NULL,
  clave_materia INT NOT NULL,
  clave_ciclo_escolar VARCHAR(9) NOT NULL,
  periodo CHAR(2) NOT NULL,
  clave_tipo_examen SMALLINT NOT NULL,
  estado_materia CHAR(1) NOT NULL,
  clave_grupo VARCHAR(3) NOT NULL DEFAULT '',
  id_modalidad_sd SMALLINT NOT NULL DEFAULT 1,
  activo SMALLINT NOT NULL DEFAULT 1,
  cve_carrera VARCHAR(3) NOT NULL,
  cve_plan_estudios INT NOT NULL,
  generacion SMALLINT NOT NULL,
  calificacion VARCHAR(4) NOT NULL,
  id_tipo_modalidad SMALLINT NOT NULL DEFAULT 4,
  num_asistencias INT NULL,
  rpe_profesor INT NULL,
  numero_acta VARCHAR(6) NULL,
  fecha_acta DATETIME NULL,
  num_oportunidad SMALLINT NULL,
  modifico VARCHAR(50) NULL,
  fecha_modificacion DATETIME NULL,
  caso_ea SMALLINT NOT NULL DEFAULT 0,
  KEY (clave_unica)
);

-- Staging of the DUI's grades. The import bulk-copies every column by ordinal and
-- fills only the DUI columns (cve_unica .. rpe_sinod); a student with an empty NOT
-- NULL column is left out. The last four columns are derived by
-- Actualizar_KARDEX_DUI.
CREATE TABLE Kardex_DUI (
  cve_unica INT NOT NULL,
  cve_mat INT NOT NULL,
  cve_gpo VARCHAR(3) NULL,
  cic_esc VARCHAR(5) NOT NULL,
  per_imp CHAR(2) NOT NULL,
  calif_fin VARCHAR(4) NOT NULL,
  tipo_exam VARCHAR(3) NULL,
  cve_salon VARCHAR(10) NULL,
  edo_mat CHAR(1) NOT NULL,
  fecha_acta DATETIME NOT NULL,
  num_acta VARCHAR(6) NULL,
  oportunid VARCHAR(2) NULL,
  rpe_sinod VARCHAR(6) NULL,
  clave_ciclo_escolar VARCHAR(9) NULL,
  clave_tipo_examen SMALLINT NULL,
  id_modalidad_sd SMALLINT NULL,
  asistencia SMALLINT NULL,
  KEY (cve_unica)
);

-- Staging of the English groups read from the .dbf file. Text fields are
-- char/varchar and numeric fields decimal, as the file's field check expects.
-- clave_ciclo_escolar and periodo are derived by Actualizar_GRUPOS_DUI.
CREATE TABLE GRUPOS_DUI (
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  gpo_ant VARCHAR(10) NULL,
  cve_gpo VARCHAR(10) NULL,
  cic_esc VARCHAR(10) NULL,
  per_imp VARCHAR(5) NULL,
  cve_salon VARCHAR(120) NULL,
  horario VARCHAR(254) NULL,
  cve_mat DECIMAL(10,0) NULL,
  capacidad DECIMAL(5,0) NULL,
  cve_ent VARCHAR(10) NULL,
  cve_maes VARCHAR(10) NULL,
  inscritos DECIMAL(5,0) NULL,
  proceso VARCHAR(5) NULL,
  modif VARCHAR(5) NULL,
  sal_ant VARCHAR(20) NULL,
  clave_ciclo_escolar VARCHAR(9) NULL,
  periodo CHAR(2) NULL
);

-- The schedule: one row per group, room, days and hours.
CREATE TABLE ProfesoresMateriasHorario (
  rpe_profesor INT NOT NULL,
  clave_materia INT NOT NULL,
  clave_grupo VARCHAR(3) NOT NULL,
  clave_ciclo_escolar VARCHAR(9) NOT NULL,
  periodo CHAR(2) NOT NULL,
  clave_salon VARCHAR(10) NOT NULL,
  dias VARCHAR(7) NOT NULL,
  hora_inicio DECIMAL(4,2) NOT NULL,
  hora_final DECIMAL(4,2) NOT NULL,
  clave_materia_estatus INT NULL,
  clave_carrera_materia VARCHAR(3) NOT NULL,
  capacidad INT NULL,
  clave_paquete VARCHAR(3) NULL,
  capacidad_intermedia INT NULL,
  id_motivo_disponibilidad INT NULL,
  rpe_profesor_sustituye INT NULL,
  firma SMALLINT NULL,
  KEY (clave_ciclo_escolar, periodo)
);

CREATE TABLE Salones (
  clave_salon VARCHAR(10) NOT NULL PRIMARY KEY,
  nombre_salon VARCHAR(50) NOT NULL,
  ubicacion VARCHAR(50) NOT NULL
);
