-- Sample rows for trying the example (scripts/example.sh loads them after the schema): two
-- careers, English subjects, terms, a teacher, two students and what the DUI reports for them.
INSERT INTO Carreras (clave_carrera, Nombrecarrera, grado) VALUES ('ARQ', 'Arquitectura', 'L'), ('MED', 'Medicina', 'L');
INSERT INTO Materias (clave_materia, nombre, clave_carrera_materia) VALUES
  (5001, 'Inglés I', 'ING'), (5002, 'Inglés II', 'ING'), (5003, 'Inglés III', 'ING');
INSERT INTO Ciclos_escolares (clave_ciclo_escolar) VALUES ('2023-2024'), ('2024-2025'), ('2025-2026'), ('2026-2027');
INSERT INTO Profesores (rpe_profesor, nombre) VALUES (1234, 'Profesora de inglés');
INSERT INTO Alumnos (clave_unica, nombre, apellido_paterno, apellido_materno) VALUES
  (123456, 'Ana', 'Ruiz', 'Paz'), (234567, 'Luis', 'Soto', 'Vega');
INSERT INTO Alumnos_Carreras (clave_unica, clave_carrera, clave_plan_estudios, generacion, ciclo, periodo, tipo_ingreso, activo) VALUES
  (123456, 'ARQ', 2010, 2023, '2023-2024', 'S1', 'N', 1), (234567, 'MED', 2010, 2023, '2023-2024', 'S1', 'N', 1);
INSERT INTO Kardex (clave_unica, clave_materia, clave_ciclo_escolar, periodo, clave_tipo_examen, estado_materia, cve_carrera,
                    cve_plan_estudios, generacion, calificacion) VALUES (123456, 5001, '2024-2025', 'S1', 1, 'A', 'ARQ', 2010, 2023, '7');
INSERT INTO dui_kardex (cve_unica, nombre, cve_mat, cve_gpo, cic_esc, per_imp, calif_fin, tipo_exam, cve_salon, edo_mat,
                        fecha_acta, num_acta, oportunid, rpe_sinod) VALUES
  (123456, 'Ana Ruiz Paz', '5001', '01', '24-25', 'S1', '9', 'OR', 'A1', 'A', '2024-12-10', 'AC1', '1', '1234'),
  (123456, 'Ana Ruiz Paz', '5002', '01', '24-25', 'S2', '8', 'OR', 'A1', 'A', '2025-06-10', 'AC2', '1', '1234'),
  (234567, 'Luis Soto Vega', '5001', '02', '25-26', 'S1', '5', 'OR', 'B2', 'R', '2025-12-10', 'AC3', '1', '1234');
