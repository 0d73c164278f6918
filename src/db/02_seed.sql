-- Rows the code needs.

-- The faculty: 3 partial exams per subject; 'ING' marks the English subjects.
INSERT INTO facultad (parcialesxmateria, clave_carrera_ingles) VALUES (3, 'ING');

-- The teacher that replaces unknown RPEs.
INSERT INTO Profesores (rpe_profesor, nombre) VALUES (0, 'Temporal Desconocido');
